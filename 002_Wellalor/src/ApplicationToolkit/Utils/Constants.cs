namespace Wellalor.ApplicationToolkit.Utils
{
    /// <summary>
    /// Licence service addresses handed to the licence wizard. They point at this machine.
    /// </summary>
    public static class Constants
    {
        public const string DefaultWebServiceUrl = "http://127.0.0.1/licenseserver/qlmservice.asmx";
        public const string RedirectorUrl = "http://127.0.0.1/licenseserver/redirector.aspx";
    }
}
