using System.ComponentModel;
using System.Diagnostics;
using System.Globalization;
using System.Resources;
using System.CodeDom.Compiler;

namespace DRADEVIO.bt.psda.Plugin.LMU {
    /// <summary>
    ///    A strongly-typed resource class, for looking up localized strings, etc.
    /// </summary>
    [GeneratedCode("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), DebuggerNonUserCode]
    internal class Message {
        private static ResourceManager resourceMan;
        private static CultureInfo resourceCulture;

        internal Message() {
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        internal static ResourceManager ResourceManager {
            get {
                if (ReferenceEquals(resourceMan, null)) {
                    ResourceManager temp = new ResourceManager("DRADEVIO.bt.psda.Plugin.LMU.Message_Gen.Message", typeof(Message).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        internal static CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }

        internal static string AppName {
                get {
                return ResourceManager.GetString("AppName", resourceCulture);
            }
        }

        internal static string AppNameFull {
                get {
                return ResourceManager.GetString("AppNameFull", resourceCulture);
            }
        }

        internal static string Common_Folder_AccessDeny {
                get {
                return ResourceManager.GetString("Common_Folder_AccessDeny", resourceCulture);
            }
        }

        internal static string Common_Helpfile_NotFound {
                get {
                return ResourceManager.GetString("Common_Helpfile_NotFound", resourceCulture);
            }
        }

        /// <summary>
        ///類似したローカライズされている文字列を検索します。
        /// </summary>
        internal static string DeleteHook_ConfirmDelete {
                get {
                return ResourceManager.GetString("DeleteHook_ConfirmDelete", resourceCulture);
            }
        }

        internal static string DeleteHook_Failed_Delete {
                get {
                return ResourceManager.GetString("DeleteHook_Failed_Delete", resourceCulture);
            }
        }

        internal static string ExecuteErr_CreateProcess {
                get {
                return ResourceManager.GetString("ExecuteErr_CreateProcess", resourceCulture);
            }
        }

        internal static string ExecuteErr_CreateProcess_NoAdmin {
                get {
                return ResourceManager.GetString("ExecuteErr_CreateProcess_NoAdmin", resourceCulture);
            }
        }

        internal static string ExecuteErr_LMUExport_NoTarget {
                get {
                return ResourceManager.GetString("ExecuteErr_LMUExport_NoTarget", resourceCulture);
            }
        }

        internal static string ExecuteErr_LMUExport_Recving {
                get {
                return ResourceManager.GetString("ExecuteErr_LMUExport_Recving", resourceCulture);
            }
        }

        internal static string ExecuteErr_LMUExport_Viewer {
                get {
                return ResourceManager.GetString("ExecuteErr_LMUExport_Viewer", resourceCulture);
            }
        }

        internal static string ExecuteErr_LMUPRecv_Exporting {
                get {
                return ResourceManager.GetString("ExecuteErr_LMUPRecv_Exporting", resourceCulture);
            }
        }

        internal static string ExecuteErr_LMUPRecv_Recving {
                get {
                return ResourceManager.GetString("ExecuteErr_LMUPRecv_Recving", resourceCulture);
            }
        }

        internal static string ExecuteErr_LMUPRecv_Viewer {
                get {
                return ResourceManager.GetString("ExecuteErr_LMUPRecv_Viewer", resourceCulture);
            }
        }

        internal static string ExecuteErr_LMURecv_Exporting {
                get {
                return ResourceManager.GetString("ExecuteErr_LMURecv_Exporting", resourceCulture);
            }
        }

        internal static string ExecuteErr_LMURecv_Recv {
                get {
                return ResourceManager.GetString("ExecuteErr_LMURecv_Recv", resourceCulture);
            }
        }

        internal static string ExecuteErr_LMURecv_Recving {
                get {
                return ResourceManager.GetString("ExecuteErr_LMURecv_Recving", resourceCulture);
            }
        }

        internal static string ExecuteErr_LMURecv_Viewer {
                get {
                return ResourceManager.GetString("ExecuteErr_LMURecv_Viewer", resourceCulture);
            }
        }

        /// <summary>
        ///類似したローカライズされている文字列を検索します。
        /// </summary>
        internal static string ExecuteErr_LMUViewer_Busy {
                get {
                return ResourceManager.GetString("ExecuteErr_LMUViewer_Busy", resourceCulture);
            }
        }

        internal static string ExecuteErr_LMUViewer_Exporting {
                get {
                return ResourceManager.GetString("ExecuteErr_LMUViewer_Exporting", resourceCulture);
            }
        }

        internal static string ExecuteErr_LMUViewer_Recving {
                get {
                return ResourceManager.GetString("ExecuteErr_LMUViewer_Recving", resourceCulture);
            }
        }

        internal static string ExecuteErr_LMUViewer_Viewer {
                get {
                return ResourceManager.GetString("ExecuteErr_LMUViewer_Viewer", resourceCulture);
            }
        }

        internal static string ExecuteErr_ProcessBusy {
                get {
                return ResourceManager.GetString("ExecuteErr_ProcessBusy", resourceCulture);
            }
        }

        internal static string ImportHook_No_Item {
                get {
                return ResourceManager.GetString("ImportHook_No_Item", resourceCulture);
            }
        }

        internal static string Option_AutoExport_FolderSelect {
                get {
                return ResourceManager.GetString("Option_AutoExport_FolderSelect", resourceCulture);
            }
        }

        internal static string Option_Group_AutoExport {
                get {
                return ResourceManager.GetString("Option_Group_AutoExport", resourceCulture);
            }
        }

        internal static string Option_Group_PeriodicalRecv {
                get {
                return ResourceManager.GetString("Option_Group_PeriodicalRecv", resourceCulture);
            }
        }

        internal static string Option_Group_RecvLog {
                get {
                return ResourceManager.GetString("Option_Group_RecvLog", resourceCulture);
            }
        }

        internal static string Option_LMU_Executing {
                get {
                return ResourceManager.GetString("Option_LMU_Executing", resourceCulture);
            }
        }

        internal static string Option_PeriodicalRecv_Timeout_120 {
                get {
                return ResourceManager.GetString("Option_PeriodicalRecv_Timeout_120", resourceCulture);
            }
        }

        internal static string Option_PeriodicalRecv_Timeout_30 {
                get {
                return ResourceManager.GetString("Option_PeriodicalRecv_Timeout_30", resourceCulture);
            }
        }

        internal static string Option_PeriodicalRecv_Timeout_45 {
                get {
                return ResourceManager.GetString("Option_PeriodicalRecv_Timeout_45", resourceCulture);
            }
        }

        internal static string Option_PeriodicalRecv_Timeout_60 {
                get {
                return ResourceManager.GetString("Option_PeriodicalRecv_Timeout_60", resourceCulture);
            }
        }

        internal static string Option_PeriodicalRecv_Timeout_90 {
                get {
                return ResourceManager.GetString("Option_PeriodicalRecv_Timeout_90", resourceCulture);
            }
        }

        internal static string Option_RecvLog_FolderSelect {
                get {
                return ResourceManager.GetString("Option_RecvLog_FolderSelect", resourceCulture);
            }
        }

        internal static string Option_RecvLog_LogExist {
                get {
                return ResourceManager.GetString("Option_RecvLog_LogExist", resourceCulture);
            }
        }

        internal static string Option_RecvLog_Not_FixedDrive {
                get {
                return ResourceManager.GetString("Option_RecvLog_Not_FixedDrive", resourceCulture);
            }
        }

        internal static string Option_RecvLog_Not_NTFSDrive {
                get {
                return ResourceManager.GetString("Option_RecvLog_Not_NTFSDrive", resourceCulture);
            }
        }

        internal static string Path_HtmlHelp {
                get {
                return ResourceManager.GetString("Path_HtmlHelp", resourceCulture);
            }
        }

        internal static string RegistPanel_FailedGetHDDFull {
                get {
                return ResourceManager.GetString("RegistPanel_FailedGetHDDFull", resourceCulture);
            }
        }

        internal static string RegistPanel_FailedSetHDDFull {
                get {
                return ResourceManager.GetString("RegistPanel_FailedSetHDDFull", resourceCulture);
            }
        }

        internal static string RegistPanel_FailedSetHDDFull_NoHDD {
                get {
                return ResourceManager.GetString("RegistPanel_FailedSetHDDFull_NoHDD", resourceCulture);
            }
        }

        internal static string RegistPanel_InvalidLogVersion {
                get {
                return ResourceManager.GetString("RegistPanel_InvalidLogVersion", resourceCulture);
            }
        }

        internal static string V12_AdminPass_IncorrectPass {
                get {
                return ResourceManager.GetString("V12_AdminPass_IncorrectPass", resourceCulture);
            }
        }

        internal static string V12_AdminPass_NotSame {
                get {
                return ResourceManager.GetString("V12_AdminPass_NotSame", resourceCulture);
            }
        }

        internal static string V12_ExecuteErr_LMURecv_NoTarget {
                get {
                return ResourceManager.GetString("V12_ExecuteErr_LMURecv_NoTarget", resourceCulture);
            }
        }

        internal static string V12_OpenAPIAuth_NotSame {
                get {
                return ResourceManager.GetString("V12_OpenAPIAuth_NotSame", resourceCulture);
            }
        }

        internal static string V12_OpenAPIAuth_OwnGen_IncorrectNameOrPass {
                get {
                return ResourceManager.GetString("V12_OpenAPIAuth_OwnGen_IncorrectNameOrPass", resourceCulture);
            }
        }

        internal static string V12_OpenAPIAuth_OwnGen_Inst {
                get {
                return ResourceManager.GetString("V12_OpenAPIAuth_OwnGen_Inst", resourceCulture);
            }
        }

        internal static string V12_OpenAPIAuth_OwnGen_LoginName {
                get {
                return ResourceManager.GetString("V12_OpenAPIAuth_OwnGen_LoginName", resourceCulture);
            }
        }

        internal static string V12_OpenAPIAuth_OwnGen_LoginName_ToolTip {
                get {
                return ResourceManager.GetString("V12_OpenAPIAuth_OwnGen_LoginName_ToolTip", resourceCulture);
            }
        }

        internal static string V12_OpenAPIAuth_OwnGen_Pass {
                get {
                return ResourceManager.GetString("V12_OpenAPIAuth_OwnGen_Pass", resourceCulture);
            }
        }

        internal static string V12_OpenAPIAuth_OwnGen_Pass_Check {
                get {
                return ResourceManager.GetString("V12_OpenAPIAuth_OwnGen_Pass_Check", resourceCulture);
            }
        }

        internal static string V12_OpenAPIAuth_OwnGen_Pass_Check_ToolTip {
                get {
                return ResourceManager.GetString("V12_OpenAPIAuth_OwnGen_Pass_Check_ToolTip", resourceCulture);
            }
        }

        internal static string V12_OpenAPIAuth_OwnGen_Pass_ToolTip {
                get {
                return ResourceManager.GetString("V12_OpenAPIAuth_OwnGen_Pass_ToolTip", resourceCulture);
            }
        }

        internal static string V12_OpenAPIAuth_OwnGen_Save {
                get {
                return ResourceManager.GetString("V12_OpenAPIAuth_OwnGen_Save", resourceCulture);
            }
        }

        internal static string V12_OpenAPIAuth_OwnGen_Save_ToolTip {
                get {
                return ResourceManager.GetString("V12_OpenAPIAuth_OwnGen_Save_ToolTip", resourceCulture);
            }
        }

        internal static string V12_OpenAPIAuth_OwnGen_Title {
                get {
                return ResourceManager.GetString("V12_OpenAPIAuth_OwnGen_Title", resourceCulture);
            }
        }

        internal static string V12_Option_JobLog_FolderSelect {
                get {
                return ResourceManager.GetString("V12_Option_JobLog_FolderSelect", resourceCulture);
            }
        }

        internal static string V12_RegistPanel_FailedGetSetting {
                get {
                return ResourceManager.GetString("V12_RegistPanel_FailedGetSetting", resourceCulture);
            }
        }

        internal static string V12_RegistPanel_FailedSetLogRecv {
                get {
                return ResourceManager.GetString("V12_RegistPanel_FailedSetLogRecv", resourceCulture);
            }
        }

        internal static string V12_RegistPanel_FailedSetting {
                get {
                return ResourceManager.GetString("V12_RegistPanel_FailedSetting", resourceCulture);
            }
        }

        internal static string V12_RegistPanel_Invalid_JobLogVersion {
                get {
                return ResourceManager.GetString("V12_RegistPanel_Invalid_JobLogVersion", resourceCulture);
            }
        }

        internal static string V122_RegistPanel_InvalidMfp {
                get {
                return ResourceManager.GetString("V122_RegistPanel_InvalidMfp", resourceCulture);
            }
        }

        internal static string V122_RegistPanel_JobLogCreating {
                get {
                return ResourceManager.GetString("V122_RegistPanel_JobLogCreating", resourceCulture);
            }
        }
    }
}
