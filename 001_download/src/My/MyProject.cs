namespace download.My
{
    using Microsoft.VisualBasic.Devices;

    // The Visual Basic "My" project piece that demarrage calls: My.MyProject.Computer.
    internal static class MyProject
    {
        private static Computer m_Computer;

        internal static Computer Computer
        {
            get
            {
                if (m_Computer == null)
                {
                    m_Computer = new Computer();
                }
                return m_Computer;
            }
        }
    }
}
