// Stand-in for the licence library (LicProtector) that 006 calls. It is a stand-in that always
// refuses: no file and no key is ever accepted, and nothing here can be made to accept one.
namespace LicProtector
{
    public enum LPStatusConstants { LP_LK_HAS_UNKNOWN = 1 }

    public enum LicViewerButtonsConstants { LP_BTN_CLOSE_HELP = 1, LP_BTN_SHOW_INVISIBLE = 2 }

    public class LicProtectorDLL510
    {
        /// <summary>What every call answers: refused (no licence).</summary>
        public const int Refused = -1;

        public int PrepareAdvanced(string licenceFile, string key) => Refused;
        public int PrepareForce(string licenceFile, string key) => Refused;
        public int SetLicViewerButton(LicViewerButtonsConstants first, LicViewerButtonsConstants second) => Refused;
        /// <summary>There is no licence to view; nothing is shown.</summary>
        public int ShowLicViewer() => Refused;
    }
}
