/*
 * Keeps a separate shared OleDb connection to an SQL Server database, with server, catalog and
 * credentials taken from Common, and runs non-query statements on it. Callers connect with
 * SI_ConnDatabaseNoMessage, check bSIConnectedDB, run statements through SI_cmdExcuteNonQuery and
 * close with SI_DisconnDatabase.
 */
using System;
using OleDb;
using System.Windows.Forms;

using ZenroTor;

namespace DrameZa
{
    static class modSIIntegration
    {
        public static OleDbConnection gSIConnDatabase;
        public static bool bSIConnectedDB;

        public static void SI_ConnDatabaseNoMessage()
        {
            string strConnectionString;

            try
            {
                gSIConnDatabase = null;

                strConnectionString = @"Provider=SQLOLEDB.1;Password=" + Common.gSIIntegServerPassword + ";Persist Security Info=False;User ID=" + Common.gSIIntegServerID + ";Initial Catalog=" + Common.gSIIntegDatabaseName + ";Data Source=" + Common.gSIIntegServerName;
                gSIConnDatabase = new OleDbConnection(strConnectionString);
                // Any failure, including a failed Open, only clears bSIConnectedDB and shows no
                // message. After a failed Open, the unopened connection object stays assigned.
                gSIConnDatabase.Open();

                bSIConnectedDB = true;
            }
            catch (Exception)
            {
                bSIConnectedDB = false;
            }
        }

        public static void SI_DisconnDatabase()
        {
            if (gSIConnDatabase != null)
            {
                // Only an open connection is closed and released; a connection that is not open
                // stays assigned.
                if (gSIConnDatabase.State == System.Data.ConnectionState.Open)
                {
                    gSIConnDatabase.Close();
                    gSIConnDatabase = null;
                }
            }
        }

        public static void SI_cmdExcuteNonQuery(string strSQL)
        {
            OleDbCommand dbCommand = new OleDbCommand(strSQL, gSIConnDatabase);

            // Errors are not rethrown. Concurrency errors show a message box, and any other error
            // writes its message, stack trace and the query text into the main form's lbCopyRight
            // label.
            try
            {
                dbCommand.ExecuteNonQuery();
            }
            catch (System.Data.DBConcurrencyException exDB)
            {
                MessageBox.Show(exDB.ToString());
            }
            catch (Exception ex)
            {
                global::DrameZa.My.MyProject.Forms.DrameZa.lbCopyRight.Text = ex.Message + "\r\n\r\n" + ex.ToString() + "\r\n" + "Query: " + strSQL;
            }
        }

        public static void SI_Integration()
        {

        }
    }
}
