// Stand-in for the OpenAPI job-log library's result codes: the ones the LMU plug-in checks.
namespace DRADEVIO.bt.psda.Plugin.LMU.OpenAPI
{
    public enum LogManageErrorCode
    {
        LMU_NO_ERROR = 0,
        /// <summary>The device answered nothing within the timeout.</summary>
        LMU_OPENAPI_CONNECTTIMEOUT,
        /// <summary>The OpenAPI account cannot be used.</summary>
        LMU_OPENAPI_EXTACCOUNTERROR,
        /// <summary>Wrong OpenAPI login name or password.</summary>
        LMU_OPENAPI_EXTAUTHFAILED,
        /// <summary>Wrong administrator password.</summary>
        LMU_AUTH_IDPASSWORD_ERROR,
        /// <summary>The device's function version lacks the job-log functions.</summary>
        LMU_INVALID_MFP_FUNC_VERSION,
        /// <summary>A job log is being created.</summary>
        LMU_JOBLOG_CREATING,
        /// <summary>The job-log application cannot be installed (no solution key).</summary>
        LMU_ERR_APP_CANNOT_INSTALL,
        /// <summary>The device refuses this PC (blacklist).</summary>
        LMU_ERR_SET_ACCESS_DENIED,
        LMU_MFP_HDD_NOT_INSTALLED
    }
}
