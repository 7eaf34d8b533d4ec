/*
 * Reads and writes Windows ini-style profile values through the Win32 profile API. ProfIOCore only
 * declares the kernel32 functions. ProfIO wraps them in static Read and Write overloads for
 * strings, bool and numeric types, converting each value to or from text. All state is static:
 * SetFileName selects the file for every later call in the process, and while no file is set,
 * calls go to the system profile instead. Failed profile calls return false, and they throw an
 * ApplicationException instead once SupportException(true) has been called.
 */
using System;
using System.Runtime.InteropServices;
using System.Text;

namespace DRADEVIO.bt.psda.Plugin.LMU
{
    /// <summary>
    /// The declarations use the default ANSI marshalling. The write functions return 0 on failure,
    /// and the read functions return the number of characters copied.
    /// </summary>
    class ProfIOCore
    {
        private const string PIC_IMPORT_DLLNAME = "KERNEL32.DLL";

        // Profile I/O
        [DllImport(PIC_IMPORT_DLLNAME)]
        public static extern uint GetPrivateProfileString(string lpAppName, string lpKeyName, string lpDefault, StringBuilder lpReturnedString, uint nSize, string lpFileName);

        // Profile I/O
        [DllImport(PIC_IMPORT_DLLNAME)]
        public static extern uint GetProfileString(string lpAppName, string lpKeyName, string lpDefault, StringBuilder lpReturnedString, uint nSize);

        // Profile I/O
        [DllImport(PIC_IMPORT_DLLNAME)]
        public static extern int WriteProfileString(string lpAppName, string lpKeyName, string lpString);

        // Profile I/O
        [DllImport(PIC_IMPORT_DLLNAME)]
        public static extern uint WritePrivateProfileString(string lpAppName, string lpKeyName, string lpString, string lpFileName);
    }

    class ProfIO
    {
        /// <summary>
        /// Size of the read buffer. The API truncates longer values to fit, so at most 1023
        /// characters come back.
        /// </summary>
        private const int PI_MAX_SBSIZE = 1024;

        /// <summary>
        /// Message of the ApplicationException raised when exceptions are turned on; it carries no
        /// detail about which call failed.
        /// </summary>
        private const string PI_ERRORCODE = "_PROFIO_ERROR_";

        /// <summary>
        /// An empty path sends _Read and _Write to the system-profile functions instead of a named
        /// file.
        /// </summary>
        private static string m_strIniPath = "";

        /// <summary>
        /// Passed to the API as the default value. Getting it back means the key was absent, which
        /// lets _Read tell a missing key from a stored one.
        /// </summary>
        private static string m_strErr = "__PROFILEIO_ERROR_CODE_STRING__";

        /// <summary>
        /// Off by default, so failures are reported only through the return value until
        /// SupportException(true) is called.
        /// </summary>
        private static bool m_bSupportException = false;

        /// <summary>
        /// Rejects a null or empty path. Otherwise it stores the path and creates the parent folder
        /// when needed; the ini file itself is created by the first write.
        /// </summary>
        public static bool SetFileName(string strIniPath)
        {
            if (strIniPath == null || strIniPath.Length <= 0)
            {
                _ThrowException();
                return false;
            }
            // The path is stored before the folder is created. A failure in CreateDirectory still
            // returns false, but later calls already use the new path.
            m_strIniPath = strIniPath;

            // ファイルが存在しない場合は作るようにする
            try
            {
                string strParentFolderPath = System.IO.Path.GetDirectoryName(strIniPath);
                if (!System.IO.Directory.Exists(strParentFolderPath))
                {
                    System.IO.Directory.CreateDirectory(strParentFolderPath);
                }
            }
            catch (System.UnauthorizedAccessException)
            {
                _ThrowException();
                return false;
            }
            catch (System.IO.IOException)
            {
                _ThrowException();
                return false;
            }

            return true;
        }

        /// <summary>
        /// The setting is process-wide and affects every later ProfIO call, including calls from
        /// other callers.
        /// </summary>
        public static bool SupportException(bool bSupportException)
        {
            m_bSupportException = bSupportException;
            return true;
        }

        /// <summary>
        /// Only an empty section or entry name is rejected here. A null value passes straight to
        /// WritePrivateProfileString, which deletes the key.
        /// </summary>
        public static bool Write(string strSec, string strEntry, string strValue)
        {
            if (strSec == String.Empty || strEntry == String.Empty)
            {
                _ThrowException();
                return false;
            }

            return _Write(strSec, strEntry, strValue);
        }

        /// <summary>
        /// Writes "True" or "False", which Convert.ToBoolean in the bool Read accepts.
        /// </summary>
        public static bool Write(string strSec, string strEntry, bool bValue)
        {
            if (strSec == String.Empty || strEntry == String.Empty)
            {
                _ThrowException();
                return false;
            }

            return _Write(strSec, strEntry, bValue.ToString());
        }

        /// <summary>
        /// ToString uses the current culture, and so does Convert.ToDecimal in Read. A value
        /// written with a comma decimal separator reads back only under a culture that uses one.
        /// </summary>
        public static bool Write(string strSec, string strEntry, decimal dValue)
        {
            if (strSec == String.Empty || strEntry == String.Empty)
            {
                _ThrowException();
                return false;
            }

            return _Write(strSec, strEntry, dValue.ToString());
        }

        /// <summary>
        /// Same culture rule as the decimal overload: written and read with the current culture's
        /// number format.
        /// </summary>
        public static bool Write(string strSec, string strEntry, double dblValue)
        {
            if (strSec == String.Empty || strEntry == String.Empty)
            {
                _ThrowException();
                return false;
            }

            return _Write(strSec, strEntry, dblValue.ToString());
        }

        public static bool Write(string strSec, string strEntry, int nValue)
        {
            if (strSec == String.Empty || strEntry == String.Empty)
            {
                _ThrowException();
                return false;
            }

            return _Write(strSec, strEntry, nValue.ToString());
        }

        public static bool Write(string strSec, string strEntry, uint unValue)
        {
            if (strSec == String.Empty || strEntry == String.Empty)
            {
                _ThrowException();
                return false;
            }

            return _Write(strSec, strEntry, unValue.ToString());
        }

        public static bool Write(string strSec, string strEntry, long lValue)
        {
            if (strSec == String.Empty || strEntry == String.Empty)
            {
                _ThrowException();
                return false;
            }

            return _Write(strSec, strEntry, lValue.ToString());
        }

        public static bool Write(string strSec, string strEntry, ulong ulValue)
        {
            if (strSec == String.Empty || strEntry == String.Empty)
            {
                _ThrowException();
                return false;
            }

            return _Write(strSec, strEntry, ulValue.ToString());
        }

        /// <summary>
        /// On any failure the ref argument keeps the caller's value. SetParent relies on this,
        /// starting from null and then applying its own default.
        /// </summary>
        public static bool Read(string strSec, string strEntry, ref string strValue)
        {
            string strReval = String.Empty;

            if (strSec == String.Empty || strEntry == String.Empty)
            {
                _ThrowException();
                return false;
            }
            if (!_Read(strSec, strEntry, ref strReval))
            {
                _ThrowException();
                return false;
            }
            strValue = strReval;

            return true;
        }

        public static bool Read(string strSec, string strEntry, ref bool bValue)
        {
            string strReval = String.Empty;
            if (strSec == String.Empty || strEntry == String.Empty)
            {
                _ThrowException();
                return false;
            }
            if (!_Read(strSec, strEntry, ref strReval))
            {
                _ThrowException();
                return false;
            }

            // Accepts "True" or "False" in any letter case. Other text, such as "1", makes
            // Convert.ToBoolean throw a FormatException whatever SupportException is set to.
            bValue = Convert.ToBoolean(strReval);

            return true;
        }

        public static bool Read(string strSec, string strEntry, ref decimal dValue)
        {
            string strReval = String.Empty;

            if (strSec == String.Empty || strEntry == String.Empty)
            {
                _ThrowException();
                return false;
            }
            if (!_Read(strSec, strEntry, ref strReval))
            {
                _ThrowException();
                return false;
            }

            // Conversion errors are not caught here, so malformed text throws even when exceptions
            // are turned off.
            dValue = Convert.ToDecimal(strReval);

            return true;
        }

        public static bool Read(string strSec, string strEntry, ref double dblValue)
        {
            string strReval = String.Empty;
            if (strSec == String.Empty || strEntry == String.Empty)
            {
                _ThrowException();
                return false;
            }
            if (!_Read(strSec, strEntry, ref strReval))
            {
                _ThrowException();
                return false;
            }

            dblValue = Convert.ToDouble(strReval);

            return true;
        }

        public static bool Read(string strSec, string strEntry, ref int nValue)
        {
            string strReval = String.Empty;
            if (strSec == String.Empty || strEntry == String.Empty)
            {
                _ThrowException();
                return false;
            }
            if (!_Read(strSec, strEntry, ref strReval))
            {
                _ThrowException();
                return false;
            }

            // "12" gives 12, while "abc" or "99999999999" make Convert.ToInt32 throw
            // (FormatException or OverflowException).
            nValue = Convert.ToInt32(strReval);

            return true;
        }

        public static bool Read(string strSec, string strEntry, ref uint unValue)
        {
            string strReval = String.Empty;
            if (strSec == String.Empty || strEntry == String.Empty)
            {
                _ThrowException();
                return false;
            }
            if (!_Read(strSec, strEntry, ref strReval))
            {
                _ThrowException();
                return false;
            }

            // A negative value such as "-1" throws an OverflowException rather than wrapping
            // around.
            unValue = Convert.ToUInt32(strReval);

            return true;
        }

        public static bool Read(string strSec, string strEntry, ref long lValue)
        {
            string strReval = String.Empty;
            if (strSec == String.Empty || strEntry == String.Empty)
            {
                _ThrowException();
                return false;
            }
            if (!_Read(strSec, strEntry, ref strReval))
            {
                _ThrowException();
                return false;
            }

            // Same rule as the other numeric reads: text outside the long range throws instead of
            // returning false.
            lValue = Convert.ToInt64(strReval);

            return true;
        }

        public static bool Read(string strSec, string strEntry, ref ulong ulValue)
        {
            string strReval = String.Empty;
            if (strSec == String.Empty || strEntry == String.Empty)
            {
                _ThrowException();
                return false;
            }
            if (!_Read(strSec, strEntry, ref strReval))
            {
                _ThrowException();
                return false;
            }

            // Same rule as the other unsigned read: a negative or oversized value throws an
            // OverflowException.
            ulValue = Convert.ToUInt64(strReval);

            return true;
        }

        /// <summary>
        /// Routes to WriteProfileString when no file has been set, and to WritePrivateProfileString
        /// for the file chosen by SetFileName.
        /// </summary>
        private static bool _Write(string strSec, string strEntry, string strValue)
        {
            if (m_strIniPath == String.Empty)
            {
                if (ProfIOCore.WriteProfileString(strSec, strEntry, strValue) == 0)
                {
                    _ThrowException();
                    return false;
                }
            }
            else
            {
                if (ProfIOCore.WritePrivateProfileString(strSec, strEntry, strValue, m_strIniPath) == 0)
                {
                    _ThrowException();
                    return false;
                }
            }
            return true;
        }

        private static bool _Read(string strSec, string strEntry, ref string strValue)
        {
            // The buffer holds PI_MAX_SBSIZE characters, matching the size passed to the API.
            StringBuilder val = new StringBuilder(PI_MAX_SBSIZE);
            strValue = string.Empty;

            if (m_strIniPath == String.Empty)
            {
                ProfIOCore.GetProfileString(strSec, strEntry, m_strErr, val, PI_MAX_SBSIZE);
            }
            else
            {
                ProfIOCore.GetPrivateProfileString(strSec, strEntry, m_strErr, val, PI_MAX_SBSIZE, m_strIniPath);
            }
            strValue = val.ToString();
            // A key stored with an empty value, such as "Key=", counts as missing just like an
            // absent key. Typed reads therefore fail on it instead of converting an empty string.
            if (strValue == m_strErr || strValue.Length <= 0)
            {
                return false;
            }
            else
            {
                return true;
            }
        }

        /// <summary>
        /// When exceptions are off this returns normally, and the caller goes on to return false.
        /// </summary>
        private static void _ThrowException()
        {
            if (m_bSupportException)
            {
                throw new ApplicationException(PI_ERRORCODE);
            }
        }
    }
}
