/*
 * Declares two event-handler delegate types, each taking the sender and its own event-args type.
 */
namespace DRADEVIO.bt.psda.Plugin.LMU
{
    public delegate void OnDevInfoChangedEventHandler(object sender, DevInfoChangedEventArgs args);
    public delegate void OnCommandRecvEventHandler(object sender, CommandRecvEventArgs args);
}
