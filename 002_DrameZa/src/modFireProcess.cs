/*
 * Turns unconfirmed fire alarm log entries into door-open commands for linked devices.
 * CheckFireDoorGroupLog reads each log row whose Confirmed flag is 0 or null and passes its alarm
 * code to CheckFireDoorGroup. That method joins the alarm's door group list with System_Device to
 * get each device's IP, then queues one command per output through InsertFireDoorOpenCommand. A
 * code with at least one group row has its log rows marked Confirmed = 1. A code with no matching
 * rows stays unconfirmed and is read again on the next call.
 */
using System;
using OleDb;
using System.Windows.Forms;

using System.Net;

using ZenroTor;

namespace DrameZa
{
    static class modFireProcess
    {

        internal static void CheckFireDoorGroupLog()
        {
            string strSQL;
            OleDbDataReader rdo;

            // A null Confirmed counts as unconfirmed, so rows inserted without the flag are still
            // processed.
            strSQL = "SELECT * FROM Fire_Alarm_Relation_Device_Log";
            strSQL = strSQL + " WHERE Confirmed = 0 OR Confirmed is null";

            DatabaseHelper.ConnectDatabase();

            rdo = DatabaseHelper.cmdExcuteReader(strSQL);
            if (rdo.HasRows == true)
            {
                while (rdo.Read())
                {
                    CheckFireDoorGroup(rdo["FireAlarmCode"].ToString());
                }
            }
            rdo.Close();

            DatabaseHelper.DisconnectDatabase();
        }

        private static void CheckFireDoorGroup(string pFIREALARMCODE)
        {
            string strSQL;
            OleDbDataReader rdo;
            // A null code becomes an empty string and each single quote is doubled, because the
            // code is spliced into SQL literals below; A'B becomes A''B.
            string strFireAlarmCode = (pFIREALARMCODE ?? "").Replace("'", "''");

            //소방 경보 이력에서 조건에 맞는 장비그룹들을 가져와 명령을 실행시킨다.

            //Select Groups LInking the Fire Alarm
            strSQL = "SELECT Fire_Alarm_Door_Group_List.FireAlarmCode, Fire_Alarm_Door_Group_List.SystemWorkID, Fire_Alarm_Door_Group_List.DeviceID, Fire_Alarm_Door_Group_List.OutputID, System_Device.DeviceIP";
            strSQL = strSQL + " FROM System_Device INNER JOIN";
            strSQL = strSQL + " Fire_Alarm_Door_Group_List ON System_Device.SystemWorkID = Fire_Alarm_Door_Group_List.SystemWorkID AND System_Device.DeviceID = Fire_Alarm_Door_Group_List.DeviceID";
            strSQL = strSQL + " WHERE FireAlarmCode = '" + strFireAlarmCode + "'";

            DatabaseHelper.ConnectDatabase();

            rdo = DatabaseHelper.cmdExcuteReader(strSQL);
            if (rdo.HasRows == true)
            {
                while (rdo.Read())
                {
                    InsertFireDoorOpenCommand(
                        rdo["DeviceIP"].ToString(),
                        rdo["SystemWorkID"].ToString(),
                        rdo["DeviceID"].ToString(),
                        rdo["OutputID"].ToString());
                }

                //Update log for confirm
                strSQL = "UPDATE Fire_Alarm_Relation_Device_Log";
                // This runs only inside the HasRows branch, after all commands for this code are
                // queued, and it confirms every log row that shares the code at once.
                strSQL = strSQL + " SET Confirmed = 1";
                strSQL = strSQL + " WHERE FireAlarmCode = '" + strFireAlarmCode + "'";
                DatabaseHelper.ConnectDatabase();
                DatabaseHelper.cmdExcuteNonQuery(strSQL);
                DatabaseHelper.DisconnectDatabase();
            }

            rdo.Close();
            DatabaseHelper.DisconnectDatabase();
        }

        private static void InsertFireDoorOpenCommand(string pDEVICEIP,
            string pSYSTEMWORKID,
            string pDEVICEID,
            string pOUTPUTID)
        {
            string strMyIP = "";

            // IPv6 entries are skipped and the loop stops at the first IPv4 address of this
            // machine, which both calls below send as the local address.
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
            // Queues an OPC0 upload for the output with "1" and "65535", the same values
            // modInputRelationProcess uses when neither a relation time nor a group mode is set.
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
