/*
 * Event payload that hands a receiver three collaborators at once: an XMLCommandParser, a
 * PipeServer and a V4CommandHelper. There is no constructor, so each reference is null until
 * whoever raises the event assigns it through the matching property. Nothing here checks which of
 * them have been set.
 */
using System;

namespace DRADEVIO.bt.psda.Plugin.LMU
{
    /// <summary>
    /// EventArgs class
    /// </summary>
    public class CommandRecvEventArgs : EventArgs
    {
        private XMLCommandParser m_xmlCommandParser = null;

        /// <summary>
        /// XML Command parser.
        /// </summary>
        public XMLCommandParser XMLCommandParser
        {
            get { return m_xmlCommandParser; }
            set { m_xmlCommandParser = value; }
        }

        private PipeServer m_PipeServer = null;

        /// <summary>
        /// パイプサーバ
        /// </summary>
        public PipeServer PipeServer
        {
            get { return m_PipeServer; }
            set { m_PipeServer = value; }
        }

        private V4CommandHelper m_v4CommandHelper = null;

        /// <summary>
        /// V4コマンドヘルパー
        /// </summary>
        public V4CommandHelper V4CommandHelper
        {
            get { return m_v4CommandHelper; }
            set { m_v4CommandHelper = value; }
        }

    }
}
