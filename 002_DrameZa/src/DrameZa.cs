using System;
using System.Data;
using System.Windows.Forms;

using ZenroTor;

namespace DrameZa
{
    /// <summary>
    /// The monitor window: on load it takes the database settings from Setup.xml beside it, then
    /// each timer tick turns the new fire-alarm and input-relation log rows into door commands.
    /// </summary>
    public partial class DrameZa : Form
    {
        public DrameZa()
        {
            InitializeComponent();
        }

        private void DrameZa_Load(object sender, EventArgs e)
        {
            DataSet data = XmlHelper.ReadXMLFile(Application.StartupPath + "/Setup.xml");

            foreach (DataRow row in data.Tables["database"].Rows)
            {
                Common.gDatabaseServer = row[0].ToString().Trim();
                Common.gDatabaseName = row[1].ToString().Trim();
                Common.gDatabaseLoginID = row[2].ToString().Trim();
                Common.gDatabaseLoginPassword = row[3].ToString().Trim();
            }

            tmrPolling.Start();
        }

        private void tmrPolling_Tick(object sender, EventArgs e)
        {
            modFireProcess.CheckFireDoorGroupLog();
            modInputRelationProcess.CheckInputRelationLog();
        }
    }
}
