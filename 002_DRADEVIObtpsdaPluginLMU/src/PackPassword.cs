using System.Xml.Serialization;
using System.Xml.Schema;
using System.Windows.Forms;

namespace DRADEVIO.bt.psda.Plugin.LMU
{
    /// <summary>
    /// LMUPlugin独自クラス定義
    /// </summary>
    internal class PackPassword
    {
        /// <summary>
        /// PackOpenAPI機能User名.
        /// </summary>
        private string m_sOpenAPIName;

        /// <summary>
        /// PackOpenAPI機能パスワード
        /// </summary>
        private string m_sOpenAPIPass;

        /// <summary>
        /// AdminPackPW
        /// </summary>
        private string m_sAdminPass;


        //
        //  パブリック メソッド
        // 
        public PackPassword()
        {
            // The fields start as empty strings, so Get returns empty values, not null, if Set was
            // never called.
            this.m_sOpenAPIName = "";
            this.m_sOpenAPIPass = "";
            this.m_sAdminPass = "";
        }


        /// <summary>
        /// 値設定
        /// </summary>
        /// <param name="sOpenAPIName">OpenAPIユーザ名</param>
        /// <param name="sOpenAPIPass">OpenAPIパスワード</param>
        /// <param name="sAdminPass">管理者パスワード</param>
        /// <returns>True：処理成功　false：処理失敗</returns>
        public bool Set(string sOpenAPIName, string sOpenAPIPass, string sAdminPass)
        {
            // Values are stored exactly as passed, with no check for null or empty. Set never
            // fails and always returns true.
            this.m_sOpenAPIName = sOpenAPIName;
            this.m_sOpenAPIPass = sOpenAPIPass;
            this.m_sAdminPass = sAdminPass;

            return (true);
        }


        /// <summary>
        /// 値取得
        /// </summary>
        /// <param name="sOpenAPIName">OpenAPIユーザ名</param>
        /// <param name="sOpenAPIPass">OpenAPIパスワード</param>
        /// <param name="sAdminPass">管理者パスワード</param>
        /// <returns>True：処理成功　false：処理失敗</returns>
        public bool Get(ref string sOpenAPIName, ref string sOpenAPIPass, ref string sAdminPass)
        {
            // All three ref arguments are overwritten on every call, and this also always returns
            // true.
            sOpenAPIName = this.m_sOpenAPIName;
            sOpenAPIPass = this.m_sOpenAPIPass;
            sAdminPass = this.m_sAdminPass;

            return (true);
        }
    }
}
