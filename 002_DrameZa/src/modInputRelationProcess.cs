/*
 * Drives output devices from unconfirmed input relation log entries. CheckInputRelationLog reads
 * log rows whose Confirmed flag is 0 or null and hands each row's relation code and operation time
 * to CheckInputRelationGroup. That method joins the output group list with System_Device to get
 * each device's IP and its stored output mode, on and off times and operation count.
 * InsertOutputOperationCommand then picks the command arguments, and a relation time from the log
 * overrides the group's own output settings. Once at least one group row is processed, every log
 * row for that code is marked Confirmed = 1; codes without group rows stay unconfirmed.
 */
using System;
using OleDb;
using System.Windows.Forms;

using System.Net;

using ZenroTor;

namespace DrameZa
{
    static class modInputRelationProcess
    {

        internal static void CheckInputRelationLog()
        {
            string strSQL;
            OleDbDataReader rdo;

            strSQL = "SELECT * FROM Input_Relation_Output_Device_Log";
            strSQL = strSQL + " WHERE Confirmed = 0 OR Confirmed is null";

            DatabaseHelper.ConnectDatabase();

            rdo = DatabaseHelper.cmdExcuteReader(strSQL);
            if (rdo.HasRows == true)
            {
                while (rdo.Read())
                {

                    // ToString on a null column gives an empty string, so a log row with no
                    // operation time reaches InsertOutputOperationCommand as "" and falls through
                    // to the group's own output settings.
                    CheckInputRelationGroup(
                        rdo["InputRelationCode"].ToString(),
                        rdo["InputRelationOPTime"].ToString());
                }
            }
            rdo.Close();

            DatabaseHelper.DisconnectDatabase();
        }


        private static void CheckInputRelationGroup(string pInputRelationCode, string pInputRelationOPTime)
        {
            string strSQL;
            OleDbDataReader rdo;
            // A null code becomes "" and single quotes are doubled, because the code is
            // concatenated into both the SELECT and the UPDATE below.
            string strInputRelationCode = (pInputRelationCode ?? "").Replace("'", "''");

            strSQL = "SELECT Input_Relation_Output_Group_List.InputRelationOutputGroupCode, Input_Relation_Output_Group_List.SystemWorkID, Input_Relation_Output_Group_List.DeviceID, Input_Relation_Output_Group_List.OutputID, System_Device.DeviceIP,";
            strSQL = strSQL + " Input_Relation_Output_Group_List.OutputMode, Input_Relation_Output_Group_List.OutputONTime, Input_Relation_Output_Group_List.OutputOFFTime, Input_Relation_Output_Group_List.OutputOperationCount";
            strSQL = strSQL + " FROM System_Device INNER JOIN";
            strSQL = strSQL + " Input_Relation_Output_Group_List ON System_Device.SystemWorkID = Input_Relation_Output_Group_List.SystemWorkID AND System_Device.DeviceID = Input_Relation_Output_Group_List.DeviceID";
            // The log's InputRelationCode is matched against the group list's
            // InputRelationOutputGroupCode column.
            strSQL = strSQL + " WHERE InputRelationOutputGroupCode = '" + strInputRelationCode + "'";

            DatabaseHelper.ConnectDatabase();

            rdo = DatabaseHelper.cmdExcuteReader(strSQL);
            if (rdo.HasRows == true)
            {
                while (rdo.Read())
                {

                    InsertOutputOperationCommand(rdo["DeviceIP"].ToString(),
                        rdo["SystemWorkID"].ToString(),
                        rdo["DeviceID"].ToString(),
                        rdo["OutputID"].ToString(),
                        pInputRelationOPTime,
                        rdo["OutputMode"].ToString(),
                        rdo["OutputONTime"].ToString(),
                        rdo["OutputOFFTime"].ToString(),
                        rdo["OutputOperationCount"].ToString());
                }

                //Update log for confirm
                strSQL = "UPDATE Input_Relation_Output_Device_Log";
                // This sits inside the HasRows branch, so confirmation follows the queued commands
                // and covers every log row with this code.
                strSQL = strSQL + " SET Confirmed = 1";
                strSQL = strSQL + " WHERE InputRelationCode = '" + strInputRelationCode + "'";
                DatabaseHelper.ConnectDatabase();
                DatabaseHelper.cmdExcuteNonQuery(strSQL);
                DatabaseHelper.DisconnectDatabase();
            }

            rdo.Close();
            DatabaseHelper.DisconnectDatabase();

        }

        private static void InsertOutputOperationCommand(string pDEVICEIP,
            string pSYSTEMWORKID,
            string pDEVICEID,
            string pOUTPUTID,
            string pInputRelationOPTime,
            string pOutputMode,
            string pOutputONTime,
            string pOutputOFFTime,
            string pOutputOPCount)
        {

            string strMyIP = "";

            // Takes this machine's first IPv4 address and sends it as the requesting address in
            // both the module control call and the upload call.
            IPHostEntry heserver = Dns.GetHostEntry(Dns.GetHostName());
            for (int intIPCount = 0; intIPCount <= heserver.AddressList.Length - 1; intIPCount++)
            {
                if (heserver.AddressList[intIPCount].AddressFamily == System.Net.Sockets.AddressFamily.InterNetwork)
                {
                    strMyIP = heserver.AddressList[intIPCount].ToString();
                    break;
                }
            }


            //화재감시반 조작자의 IP로 통신모듈을 제어하도록 입력
            CommunicationFunctions.CommunicationModuleControl(strMyIP, pDEVICEIP, "RSTART", pSYSTEMWORKID, pDEVICEID);

            //Input Relation OutTime is defiined
            if (pInputRelationOPTime == "0")
            {
                // An exact "0" from the log queues mode "0" with all times zero. The test is a
                // string comparison, so "00" or "0.0" take the numeric branch instead and queue
                // mode "1" with time "0".
                CommunicationFunctions.InsertUploadDataToDevice("1",
                         pDEVICEID,
                         strMyIP,
                         pDEVICEIP,
                         "OPC0",
                         pOUTPUTID,
                         "0",
                         "0",
                         "0",
                         "0",
                         "",
                         "SW");
            }
            else if (!string.IsNullOrEmpty(pInputRelationOPTime))
            {
                if (Convert.ToDouble(pInputRelationOPTime) > 6000)
                {
                    pInputRelationOPTime = Convert.ToString(Common.OUTPUT_OP_INFINITY_TIME);
                }
                else
                {
                    pInputRelationOPTime = Convert.ToString(Convert.ToDouble(pInputRelationOPTime) * 10);
                }

                CommunicationFunctions.InsertUploadDataToDevice("1",
                      pDEVICEID,
                      strMyIP,
                      pDEVICEIP,
                      "OPC0",
                      pOUTPUTID,
                      "1",
                      pInputRelationOPTime,
                      "0",
                      "0",
                      "",
                      "SW");
            }
            else if (!string.IsNullOrEmpty(pOutputMode))
            {
                // With no relation time, the group's stored mode, on time, off time and operation
                // count are passed on unchanged.
                CommunicationFunctions.InsertUploadDataToDevice("1",
                    pDEVICEID,
                    strMyIP,
                    pDEVICEIP,
                    "OPC0",
                    pOUTPUTID,
                    pOutputMode,
                    pOutputONTime,
                    pOutputOFFTime,
                    pOutputOPCount,
                    "",
                    "SW");
            }
            else
            {
                // This is the fallback when neither the log nor the group gives a mode: mode "1"
                // with "65535" as the time argument, the same as modFireProcess's door-open call.
                CommunicationFunctions.InsertUploadDataToDevice("1",
                        pDEVICEID,
                        strMyIP,
                        pDEVICEIP,
                        "OPC0",
                        pOUTPUTID,
                        "1",
                        "65535",
                        "0",
                        "0",
                        "",
                        "SW");
            }

        }


    }
}
