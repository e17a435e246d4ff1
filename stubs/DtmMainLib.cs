// Stand-in for DtmMainLib: the HART DTM prototype that CDtmMain derives from, and the ActiveX
// control base of the DTM's GUI control.
using System.Windows.Forms;

namespace DtmMainLib.DtmMain
{
    public class CDtmMainPrototypeHART
    {
        public CDtmMainPrototypeHART(string a_installationPath, bool a_flag)
        {
            InstallationPath = a_installationPath;
            Flag = a_flag;
        }

        public string InstallationPath { get; private set; }
        public bool Flag { get; private set; }

        /// <summary>
        /// Shows the DTM assembly's name and version and the installation path.
        /// </summary>
        public virtual void AboutDialog()
        {
            var name = GetType().Assembly.GetName();
            MessageBox.Show(name.Name + " " + name.Version + "\r\n" + InstallationPath, "About " + name.Name);
        }
    }
}

namespace DtmMainLib.GUI
{
    public class CJaldetoActiveXInterface : UserControl { }
}
