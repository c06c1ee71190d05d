/*
 * Tests drive the monitor form and the two log processors against a test database, then read back
 * queued packets, control rows and confirmation flags. The form test checks that loading picks up
 * the database name from the setup file and starts polling. The other tests seed group lists and
 * unconfirmed log rows, call one processor directly, reconnect, and compare packet rows flattened
 * to strings.
 */
using System.Windows.Forms;
using Xunit;
using ZenroTor;
using ZenroTor.Tests;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace DrameZa.Tests
{
    public class DrameZaTests
    {
        [Fact]
        public void WindowOpensWithSetupDatabaseAndPolls()
        {
            var form = My.MyProject.Forms.DrameZa;
            try
            {
                form.Show();
                Application.DoEvents();
                Assert.True(form.Visible);
                Assert.True(form.tmrPolling.Enabled);
                Assert.Equal("ZenroTor", Common.gDatabaseName);
            }
            finally
            {
                // Disposing the form makes the next read of MyProject.Forms.DrameZa build a fresh
                // one.
                form.Dispose();
            }
        }

        /// <summary>A new upgraded database with controller 1 (IP 127.0.0.2).</summary>
        private static void OpenWithController()
        {
            TestDatabase.Open(true);
            TestDatabase.Execute("INSERT INTO System_Device (SystemWorkID, DeviceID, DeviceName, DeviceIP) VALUES ('1', '1', 'C1', '127.0.0.2')");
        }

        private static string Packets()
        {
            // PacketData1 holds the output ID, so sorting on it keeps the order of the joined
            // string stable.
            var table = DatabaseHelper.cmdGetDataTable("SELECT DestIPAddress, PacketCommand, PacketData1, PacketData2, PacketData3, PacketData4, PacketData5, PacketStatus FROM Comm_Send_Packet ORDER BY PacketData1");
            var rows = new System.Collections.Generic.List<string>();
            foreach (System.Data.DataRow row in table.Rows)
            {
                rows.Add(string.Join(" ", row.ItemArray));
            }
            return string.Join("|", rows);
        }

        [Fact]
        public void FireAlarmOpensEveryLinkedOutputAndConfirms()
        {
            OpenWithController();
            TestDatabase.Execute("INSERT INTO Fire_Alarm_Door_Group_List (FireAlarmCode, SystemWorkID, DeviceID, OutputID) VALUES ('F1', '1', '1', '1'), ('F1', '1', '1', '2')");
            // F2 has no door group rows, so its log row must stay unconfirmed while F1's is
            // confirmed.
            TestDatabase.Execute("INSERT INTO Fire_Alarm_Relation_Device_Log (FireAlarmCode, Confirmed) VALUES ('F1', 0), ('F2', 0)");

            modFireProcess.CheckFireDoorGroupLog();
            // Packets() reads through DatabaseHelper, so its connection is opened again after the
            // processor runs.
            DatabaseHelper.ConnectDatabase();

            // Only one RSTART is expected for the controller, even though F1 links two of its
            // outputs.
            Assert.Equal("1", TestDatabase.Value("SELECT COUNT(*) FROM Comm_Control WHERE DestIPAddress = '127.0.0.2' AND CommCommand = 'RSTART' AND SenderIPAddress = ?", CommonFunctions.getLocalIPAddress()).ToString());
            Assert.Equal("127.0.0.2 OPC0 1 1 65535 0 0 SW|127.0.0.2 OPC0 2 1 65535 0 0 SW", Packets());
            Assert.Equal("1", TestDatabase.Value("SELECT COUNT(*) FROM Fire_Alarm_Relation_Device_Log WHERE FireAlarmCode = 'F1' AND Confirmed = 1").ToString());
            Assert.Equal("0", TestDatabase.Value("SELECT COUNT(*) FROM Fire_Alarm_Relation_Device_Log WHERE FireAlarmCode = 'F2' AND Confirmed = 1").ToString());
        }

        /// <summary>
        /// Expected strings are PacketData2 to PacketData5. A given OPTime overrides the group's
        /// settings: 0 gives 0 0 0 0, 12 gives mode 1 with 12 × 10 = 120, and 7000 is capped at
        /// 65535 instead of 70000. An empty OPTime uses the group's mode, on, off and count, and
        /// when those are empty too the result falls back to 1 65535 0 0.
        /// </summary>
        [Theory]
        [InlineData("0", "1", "5", "5", "1", "0 0 0 0")]
        [InlineData("12", "1", "5", "5", "1", "1 120 0 0")]
        [InlineData("7000", "1", "5", "5", "1", "1 65535 0 0")]
        [InlineData("", "2", "5", "6", "3", "2 5 6 3")]
        [InlineData("", "", "", "", "", "1 65535 0 0")]
        public void InputRelationQueuesOutputCommandByTimeRules(string opTime, string mode, string onTime, string offTime, string count, string expected)
        {
            OpenWithController();
            TestDatabase.Execute("INSERT INTO Input_Relation_Output_Group_List (InputRelationOutputGroupCode, SystemWorkID, DeviceID, OutputID, OutputMode, OutputONTime, OutputOFFTime, OutputOperationCount) VALUES ('G1', '1', '1', '3', ?, ?, ?, ?)", mode, onTime, offTime, count);
            // G2 has no output group, so only the G1 log row may end up confirmed.
            TestDatabase.Execute("INSERT INTO Input_Relation_Output_Device_Log (InputRelationCode, InputRelationOPTime, Confirmed) VALUES ('G1', ?, 0), ('G2', '0', 0)", opTime);

            modInputRelationProcess.CheckInputRelationLog();
            DatabaseHelper.ConnectDatabase();

            Assert.Equal("127.0.0.2 OPC0 3 " + expected + " SW", Packets());
            Assert.Equal("1", TestDatabase.Value("SELECT COUNT(*) FROM Comm_Control WHERE CommCommand = 'RSTART'").ToString());
            Assert.Equal("1", TestDatabase.Value("SELECT COUNT(*) FROM Input_Relation_Output_Device_Log WHERE Confirmed = 1").ToString());
            Assert.Equal("G1", TestDatabase.Value("SELECT InputRelationCode FROM Input_Relation_Output_Device_Log WHERE Confirmed = 1"));
        }
    }
}
