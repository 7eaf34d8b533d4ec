using System.IO;
using System.Reflection;
using System.Windows.Forms;

namespace DRADEVIO.bt.psda.Plugin.LMU
{
    /// <summary>
    /// Common Utility
    /// </summary>
    public static class Utility
    {
        #region fields
        private static System.Drawing.Font defaultFont;
        #endregion

        #region Public methods

        /// <summary>
        /// Get the directory of the application execution files
        /// </summary>
        public static string GetModulePath() {
            // GetEntryAssembly returns null when called from unmanaged code, so callers then get
            // an empty string rather than an exception.
            var assembly = Assembly.GetEntryAssembly();
            if (assembly == null)
            {
                return "";
            }

            return Path.GetDirectoryName(assembly.Location);
        }

        /// <summary>
        /// Does the specified directory or file exist
        /// </summary>

        public static bool IsExistPath(string strPath, bool bDirectory) 
        {
            // Only the empty string is rejected here; a null path goes on to FileInfo.
            if( strPath == string.Empty )
                return false;


            var path = new FileInfo( strPath );

            // With bDirectory set, strPath itself is checked as a folder.
            return ( bDirectory ) ? Directory.Exists( strPath ) : path.Exists;
        }
        #endregion
        /// <summary>
        /// Initialize the style of the form,mostly for the Font.
        /// </summary>
        /// <param name="target"></param>
        public static void InitFormStyle(Form target){
            // The font is captured here because InitFont does nothing while defaultFont is null.
            defaultFont = Control.DefaultFont;
            InitFont(target.Controls);
        }
        /// <summary>
        /// do init the font of all controls on form
        /// </summary>
        /// <param name="targetList"></param>
        private static void InitFont(Control.ControlCollection targetList)
        {
            if (targetList != null && defaultFont != null){
                foreach (Control s in targetList)
                {
                    // Keeping each control's own style preserves bold or italic while the family
                    // and size come from the default font.
                    var style = s.Font.Style;
                    //修改为使用默认字体库
                    s.Font = new System.Drawing.Font(defaultFont, style);
                    // Recursion reaches controls nested inside panels and group boxes.
                    InitFont(s.Controls);
                }
            }
        }

    }
}
