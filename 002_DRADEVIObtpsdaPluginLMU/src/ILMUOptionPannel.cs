/*
 * Contract for option panels that attach to an LMUOption parent, validate their settings and save
 * them to file.
 */
using System.Windows.Forms;

namespace DRADEVIO.bt.psda.Plugin.LMU
{
    public interface ILMUOptionPannel
    {
        void SetParent(LMUOption lmuOption);

        bool CheckSettings();

        void DoSaveSettingsToFile();
    }
}
