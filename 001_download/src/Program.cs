namespace download
{
    using System;
    using System.Windows.Forms;

    // The start of download.exe: shows the installer form.
    internal static class Program
    {
        [STAThread]
        private static void Main()
        {
            Application.EnableVisualStyles();
            Application.Run(new demarrage());
        }
    }
}
