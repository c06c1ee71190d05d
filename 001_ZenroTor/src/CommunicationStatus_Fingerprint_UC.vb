' Monitors the packets queued for one sender IP address in Comm_Send_Packet_Fingerprint_UC and
' lets the user cancel, retry or inspect them. On load it builds one shared WHERE clause,
' m_SQLWHERE, from gSenderIPAddress and, for the FINGERPRINT type, three packet commands. The
' counts, the result grid, retry and the final delete all reuse that clause, so gSenderIPAddress
' and gCommunicationType must be set before the form loads. Once the form is shown, TimerRefresh
' repeatedly counts packets by status. When every packet has ended, it either closes the form or
' retries the failures before opening the result grid. Cancel sends stop commands and tmrStopCheck
' polls Comm_Control_Fingerprint_UC until every row reads CSTOP; closing the form deletes this
' sender's packets.
Imports DevExpress.XtraEditors.DXErrorProvider
Imports System.Xml

Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.Utils

Imports OleDb

Public Class CommunicationStatus_Fingerprint_UC
    ''' <summary>
    ''' Every query filters on this value, and single quotes are doubled before it is embedded in
    ''' SQL text.
    ''' </summary>
    Public gSenderIPAddress As String
    ''' <summary>
    ''' "FINGERPRINT" narrows m_SQLWHERE to the REG, UREG and URGA commands, and "CARDHOLDER"
    ''' changes which grid data columns are shown.
    ''' </summary>
    Public gCommunicationType As String
    ''' <summary>
    ''' Only displayed, copied into teType on load.
    ''' </summary>
    Public gCommunicationTypeName As String
    ''' <summary>
    ''' True while the result panel is expanded. CalcCommunicationStatus reads it to choose between
    ''' reloading the open grid and toggling the panel open.
    ''' </summary>
    Private m_blnShowResult As Boolean
    Private m_blnCancelUpload As Boolean = False
    ''' <summary>
    ''' Built once in the Load handler. It always starts with " WHERE", so callers append only " AND
    ''' ..." clauses to it.
    ''' </summary>
    Private m_SQLWHERE As String
    ''' <summary>
    ''' Counts automatic retries after a pass that ended with failures; it is reset to 0 once the
    ''' results are shown.
    ''' </summary>
    Private m_AutoReuploadCount As Integer
    Private CommunicationStatusDataSource As ArrayList

#Region "Constant"
    ''' <summary>
    ''' These values are compared with the PacketStatus column. UPLOAD_ALL is not a stored status
    ''' but a marker that tells ShowCommunicationStatus to add no status filter.
    ''' </summary>
    Const UPLOAD_ALL As String = "ALL"
    Const UPLOAD_REQUESTED As String = "SW"
    Const UPLOAD_FINISHED As String = "SC"
    ''' <summary>
    ''' Compared with the PacketResult column, not with PacketStatus.
    ''' </summary>
    Const UPLOAD_RESULT_OK As String = "OK0000"
#End Region

#Region "Message"
    '-- List
    Private list001 As String '-- "All Process"
    Private list002 As String '-- "Canceld Process"
    Private list003 As String '-- "Finished Process"
    Private list004 As String '-- "Failed Process"

    '-- Message
    Private msg0001 As String
    Private msg0050 As String
    Private msg0051 As String
    Private msg0101 As String
    Private msg0102 As String
    Private msg0103 As String

    '-- Grid
    Private grd0001 As String '-- Command
    Private grd0002 As String '-- Error
    Private grd0003 As String '-- Time End
    Private grd0004 As String '-- Status
    Private grd0005 As String '-- Data
    Private grd0101 As String '-- ID Format
    Private grd0102 As String '-- ID Value
    '-- Status
    Private stt0101 As String '-- Status = Upload will be requested
    Private stt0102 As String '-- Status = Upload completed
    Private stt0103 As String '-- Status = Upload Error
    Private stt0104 As String '-- Status = Upload stopped

    '--Result String
    Private OK0000 As String
    Private ER0001 As String
    Private ER0002 As String
    Private ER0003 As String
    Private ER0004 As String
    Private ER0005 As String
    Private ER0006 As String
    Private ER0007 As String
    Private ER0008 As String
    Private ER0009 As String
    Private ER0010 As String
    Private ER0011 As String
    Private ER0012 As String
    Private BS0000 As String
    Private ER1000 As String
    Private ER1001 As String
    Private ER1002 As String
    Private ER1003 As String
    Private ER1004 As String
    Private ER1099 As String
    Private ER2001 As String
    Private ER2002 As String
    Private ER1100 As String
    Private ER1101 As String
    Private ER1102 As String
    Private ER3001 As String
    Private ER7001 As String
    Private ER8000 As String
    Private ER9000 As String
    Private ER9001 As String
    Private NR0000 As String
    Private LE0000 As String
    Private SD0000 As String

    '-- 처리결과 ID값
    Private IDR0 As String '-- 사원번호 미등록
    Private IDR1 As String '-- 등록완료
    Private IDD0 As String '-- 삭제완료
    Private IDC0 As String '-- 지문변환오류
    Private IDC1 As String '-- 지문변환완료
    Private IDI0 As String '-- 지문추가
    Private IDI1 As String '-- 지문삭제
    Private EVC0 As String '-- 이벤트 변환 완료
    Private EVC1 As String '-- 이벤트 변환 실패

    '-- 처리결과 상세정보
    Private RDD0 As String '-- Start
    Private RDD1 As String '-- 오류발생
    Private RDD2 As String '-- LED OFF
    Private RDD3 As String '-- LED ON
    Private RDD4 As String '-- Restart
    Private CTR0 As String '-- 지문추가 실패
    Private CTR1 As String '-- 지문추가 성공
    Private CTR2 As String '-- 지문추가 실패 > 카드ID불일치
    Private CTR3 As String '-- 지문추가 실패 > 같은손가락 존재
    Private CTR4 As String '-- 지문추가 실패 > 지문DB의 사원번호중복
    Private CTR5 As String '-- 지문추가 실패 > 기타에러
    Private FLW0 As String '-- 과부하 지문추가
    Private IOD0 As String '-- Input No Data
    Private TSD0 As String '-- Transfered Success
    Private HOL0 As String '-- 휴일경우 거부
    Private ITO0 As String '-- 지문변환 진행중
    Private OPT0 As String '-- PC에 의해서 중지 
    Private OPM0 As String '-- 메모리가 가득참
    Private OPC0 As String '-- 명령을 지원하지 않음 
    Private AOS0 As String '-- Already Online System  

#End Region

#Region " Language, DB Config File Load Function "

    ''' <summary>
    ''' Reads the XML file into a DataSet through XmlHelper, and the table name decides which group
    ''' of captions and texts a row fills. If a table has several rows, the last one wins. A row
    ''' missing any named column makes the DataRow indexer throw. Result and status texts stay
    ''' Nothing until this runs, and ShowCommunicationStatus and gvCommStatus_RowCellStyle rely on
    ''' them.
    ''' </summary>
    Private Sub LoadLanguageXml(ByVal strLanguageFile As String)
        '-- Xml File Load
        '================================================================================
        Dim strFile As String = ""
        Dim dsXml As New DataSet
        Dim dtXml As New DataTable

        ' The path is resolved relative to Application.StartupPath, so the file must sit beside
        ' the executable.
        strFile = Application.StartupPath & "/" & strLanguageFile
        dsXml = XmlHelper.ReadXMLFile(strFile)

        Cursor.Current = Cursors.WaitCursor
        ' BeginUpdate and EndUpdate batch the many caption changes into a single layout pass.
        LayoutControlGroup.BeginUpdate()
        For Each dtXml In dsXml.Tables
            For Each dr As DataRow In dtXml.Rows
                If dtXml.TableName = "CommunicationForm" Then
                    '-- Form
                    lbTitle.Text = dr("lbTitle").ToString.Trim
                    lkExit.Text = dr("lkExit").ToString.Trim

                    grpStatus.Text = dr("grpStatus").ToString.Trim
                    lbType.Text = dr("lbType").ToString.Trim
                    lbAllPackets.Text = dr("lbAllPackets").ToString.Trim
                    lbInProgressPackets.Text = dr("lbInProgressPackets").ToString.Trim
                    lbCompletedPackets.Text = dr("lbCompletedPackets").ToString.Trim
                    lbFailedPackets.Text = dr("lbFailedPackets").ToString.Trim
                    btViewResults.Text = dr("btViewResults").ToString.Trim
                    btRetry.Text = dr("btRetry").ToString.Trim
                    btCancel.Text = dr("btCancel").ToString.Trim
                    grpResultView.Text = dr("grpResultView").ToString.Trim
                    grpResultType.Text = dr("grpResultType").ToString.Trim
                ElseIf dtXml.TableName = "CommunicationFormMessage" Then
                    '-- Message
                    msg0001 = dr("msg0001").ToString.Trim
                    msg0050 = dr("msg0050").ToString.Trim
                    msg0051 = dr("msg0051").ToString.Trim
                    msg0101 = dr("msg0101").ToString.Trim
                    msg0102 = dr("msg0102").ToString.Trim
                    msg0103 = dr("msg0103").ToString.Trim

                ElseIf dtXml.TableName = "CommunicationFormItem" Then
                    list001 = dr("list001").ToString.Trim
                    list002 = dr("list002").ToString.Trim
                    list003 = dr("list003").ToString.Trim
                    list004 = dr("list004").ToString.Trim

                    ' Radio items 0 to 3 must stay in this order, because ShowCommunicationStatus
                    ' maps SelectedIndex 0, 1, 2 and 3 to all, SR, SC and SE.
                    rgpReportType.Properties.Items(0).Description = list001
                    rgpReportType.Properties.Items(1).Description = list002
                    rgpReportType.Properties.Items(2).Description = list003
                    rgpReportType.Properties.Items(3).Description = list004

                    grd0001 = dr("grd0001").ToString.Trim
                    grd0002 = dr("grd0002").ToString.Trim
                    grd0003 = dr("grd0003").ToString.Trim
                    grd0004 = dr("grd0004").ToString.Trim
                    grd0005 = dr("grd0005").ToString.Trim
                    grd0101 = dr("grd0101").ToString.Trim
                    grd0102 = dr("grd0102").ToString.Trim

                    stt0101 = dr("stt0101").ToString.Trim
                    stt0102 = dr("stt0102").ToString.Trim
                    stt0103 = dr("stt0103").ToString.Trim
                    stt0104 = dr("stt0104").ToString.Trim
                    '-- Result String ……“OK0000”
                    OK0000 = dr("OK0000").ToString.Trim

                    '-- Result String ……“ER0001”～“ER0012”
                    ER0001 = dr("ER0001").ToString.Trim
                    ER0002 = dr("ER0002").ToString.Trim
                    ER0003 = dr("ER0003").ToString.Trim
                    ER0004 = dr("ER0004").ToString.Trim
                    ER0005 = dr("ER0005").ToString.Trim
                    ER0006 = dr("ER0006").ToString.Trim
                    ER0007 = dr("ER0007").ToString.Trim
                    ER0008 = dr("ER0008").ToString.Trim
                    ER0009 = dr("ER0009").ToString.Trim
                    ER0010 = dr("ER0010").ToString.Trim
                    ER0011 = dr("ER0011").ToString.Trim
                    ER0012 = dr("ER0012").ToString.Trim

                    '-- Result String ……“BS0000”, “ER1000”～“ER1004”, “ER1099”
                    BS0000 = dr("BS0000").ToString.Trim
                    ER1000 = dr("ER1000").ToString.Trim
                    ER1001 = dr("ER1001").ToString.Trim
                    ER1002 = dr("ER1002").ToString.Trim
                    ER1003 = dr("ER1003").ToString.Trim
                    ER1004 = dr("ER1004").ToString.Trim
                    ER1099 = dr("ER1099").ToString.Trim

                    '-- Result String ……“ER2001”, “ER2002”
                    ER2001 = dr("ER2001").ToString.Trim
                    ER2002 = dr("ER2002").ToString.Trim

                    '-- Result String ……“ER1100”～“ER1102”
                    ER1100 = dr("ER1100").ToString.Trim
                    ER1101 = dr("ER1101").ToString.Trim
                    ER1102 = dr("ER1102").ToString.Trim

                    '-- Result String ……“ER3001”
                    ER3001 = dr("ER3001").ToString.Trim

                    '-- Result String ……“ER7001”
                    ER7001 = dr("ER7001").ToString.Trim

                    '-- Result String ……“ER8000”
                    ER8000 = dr("ER8000").ToString.Trim

                    '-- Result String ……“ER9000”
                    ER9000 = dr("ER9000").ToString.Trim

                    '-- Result String ……“ER9001”
                    ER9001 = dr("ER9001").ToString.Trim

                    '-- Result String ……"NR0000"
                    NR0000 = dr("NR0000").ToString.Trim

                    '-- Result String ……"LE0000"
                    LE0000 = dr("LE0000").ToString.Trim

                    '-- Result String ……"SD0000"
                    SD0000 = dr("SD0000").ToString.Trim

                    '-- 처리결과 ID값
                    IDR0 = dr("IDR0").ToString.Trim '-- 사원번호 미등록
                    IDR1 = dr("IDR1").ToString.Trim '-- 등록완료
                    IDD0 = dr("IDD0").ToString.Trim '-- 삭제완료
                    IDC0 = dr("IDC0").ToString.Trim '-- 지문변환오류
                    IDC1 = dr("IDC1").ToString.Trim '-- 지문변환완료
                    IDI0 = dr("IDI0").ToString.Trim '-- 지문추가
                    IDI1 = dr("IDI1").ToString.Trim '-- 지문삭제
                    EVC0 = dr("EVC0").ToString.Trim '-- 이벤트 변환 완료
                    EVC1 = dr("EVC1").ToString.Trim '-- 이벤트 변환 실패

                    '-- 처리결과 상세정보
                    RDD0 = dr("RDD0").ToString.Trim '-- Start
                    RDD1 = dr("RDD1").ToString.Trim '-- 오류발생
                    RDD2 = dr("RDD2").ToString.Trim '-- LED OFF
                    RDD3 = dr("RDD3").ToString.Trim '-- LED ON
                    RDD4 = dr("RDD4").ToString.Trim '-- Restart
                    CTR0 = dr("CTR0").ToString.Trim '-- 지문추가 실패
                    CTR1 = dr("CTR1").ToString.Trim '-- 지문추가 성공
                    CTR2 = dr("CTR2").ToString.Trim '-- 지문추가 실패 > 카드ID불일치
                    CTR3 = dr("CTR3").ToString.Trim '-- 지문추가 실패 > 같은손가락 존재
                    CTR4 = dr("CTR4").ToString.Trim '-- 지문추가 실패 > 지문DB의 사원번호중복
                    CTR5 = dr("CTR5").ToString.Trim '-- 지문추가 실패 > 기타에러
                    FLW0 = dr("FLW0").ToString.Trim '-- 과부하 지문추가
                    IOD0 = dr("IOD0").ToString.Trim '-- Input No Data
                    TSD0 = dr("TSD0").ToString.Trim '-- Transfered Success
                    HOL0 = dr("HOL0").ToString.Trim '-- 휴일경우 거부
                    ITO0 = dr("ITO0").ToString.Trim '-- 지문변환 진행중
                    OPT0 = dr("OPT0").ToString.Trim '-- PC에 의해서 중지 
                    OPM0 = dr("OPM0").ToString.Trim '-- 메모리가 가득참
                    OPC0 = dr("OPC0").ToString.Trim '-- 명령을 지원하지 않음 
                    AOS0 = dr("AOS0").ToString.Trim '-- Already Online System  
                End If
            Next
        Next
        LayoutControlGroup.EndUpdate()
        Cursor.Current = Cursors.Default

    End Sub
#End Region

#Region " Event "
    ''' <summary>
    ''' Counts this sender's SW packets using only the IP address, without the command filter in
    ''' m_SQLWHERE. If any remain, it warns and asks for confirmation, and answering No cancels the
    ''' close. Every close that goes ahead, including the automatic close from
    ''' CalcCommunicationStatus, ends in FinishCommunication.
    ''' </summary>
    Private Sub CommunicationStatus_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        '-- For Release
        '================================================================================
        Dim LnResult As MsgBoxResult
        Dim SqlReader As OleDbDataReader
        Dim strQuery As String = ""
        Dim intInProgress As Integer = 0

        strQuery = "                  SELECT COUNT(*) AS PACKETCOUNT FROM Comm_Send_Packet_Fingerprint_UC"
        strQuery += " WHERE SenderIPAddress = N'" & Replace(gSenderIPAddress, "'", "''") & "' AND PacketStatus = N'SW'"

        Cursor.Current = Cursors.WaitCursor
        SqlReader = DatabaseHelper.cmdExcuteReader(strQuery)
        Do While SqlReader.Read
            ' COUNT(*) is read as text and converted implicitly to Integer. Zero rows read leaves
            ' the value at 0.
            intInProgress = (SqlReader("PACKETCOUNT").ToString)
        Loop
        SqlReader.Close()

        If intInProgress > 0 Then
            '-- Progress가 남아 있을 때
            '-- Closing 확인
            MsgBox(msg0051, MsgBoxStyle.Exclamation, "VantagePoint")
            LnResult = MsgBox(msg0102, MsgBoxStyle.Question + MsgBoxStyle.YesNo, "VantagePoint")
            If LnResult = vbNo Then
                ' Exiting here skips FinishCommunication, so the packets stay in the table while
                ' the form stays open.
                e.Cancel = True
                Exit Sub
            End If
            ' Only issues stop commands and arms tmrStopCheck; the delete below still runs
            ' straight after.
            CancelCommunication()
        End If

        ' Stops periodic recounting before this sender's rows are removed.
        TimerRefresh.Enabled = False
        FinishCommunication()

    End Sub

    ''' <summary>
    ''' Order matters here: the language texts and m_SQLWHERE must exist before the Shown handler
    ''' starts TimerRefresh, whose first tick queries with m_SQLWHERE.
    ''' </summary>
    Private Sub CommunicationStatus_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        '-- Common
        DevExpress.UserSkins.BonusSkins.Register()
        Me.Text = "Communication Status(Fingerprint) :: VantagePoint"

        '-- Function
        CleanGarbagePacket()
        LoadLanguageXml(gLanguage)

        teType.Text = gCommunicationTypeName

        ' The form opens collapsed, at a compact height, with the result grid hidden.
        grpResultView.Expanded = False
        Me.Height = 340

        '-- Initial Panel Setting
        btRetry.Enabled = False

        '-- Set SQL where
        m_SQLWHERE = " WHERE SenderIPAddress = N'" & Replace(gSenderIPAddress, "'", "''") & "'"
        ' The parentheses keep the three ORs together, so a later " AND PacketStatus = ..."
        ' applies to all three commands rather than only the last.
        If gCommunicationType = "FINGERPRINT" Then
            m_SQLWHERE += " AND ("
            m_SQLWHERE += " PacketCommand = N'REG' OR"
            m_SQLWHERE += " PacketCommand = N'UREG' OR"
            m_SQLWHERE += " PacketCommand = N'URGA')"
        End If
    End Sub

#Region "Control Event"

    ''' <summary>
    ''' Counting starts only once the form is visible, not during Load.
    ''' </summary>
    Private Sub CommunicationStatus_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        TimerRefresh.Enabled = True
    End Sub

    ''' <summary>
    ''' CalcCommunicationStatus disables TimerRefresh on entry and re-enables it only while packets
    ''' are pending, so a slow count is never overlapped by the next tick.
    ''' </summary>
    Private Sub TimerRefresh_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerRefresh.Tick
        CalcCommunicationStatus()
    End Sub

    ''' <summary>
    ''' Colours every cell of a row from its status text. The comparison uses the localized stt
    ''' texts because ShowCommunicationStatus has already replaced the raw status codes with them.
    ''' </summary>
    Private Sub gvCommStatus_RowCellStyle(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.RowCellStyleEventArgs) Handles gvCommStatus.RowCellStyle
        Dim View As GridView = sender
        Dim strStatus As String

        ' Negative handles belong to group and other non-data rows, which have no status cell.
        If e.RowHandle < 0 Then Return

        ' Columns(9) is PacketStatus, because of the SELECT order in ShowCommunicationStatus.
        ' Reordering that SELECT changes which cell is compared here.
        strStatus = View.GetRowCellDisplayText(e.RowHandle, View.Columns(9))
        If strStatus = stt0101 Then
            e.Appearance.ForeColor = Color.GreenYellow
        End If

        If strStatus = stt0102 Then
            ' Completed rows take the exit link's colour rather than a fixed one.
            e.Appearance.ForeColor = lkExit.ForeColor
        End If

        If strStatus = stt0103 Then
            e.Appearance.ForeColor = Color.OrangeRed
        End If
    End Sub

    ''' <summary>
    ''' Polls Comm_Control_Fingerprint_UC after CancelCommunication. Once every row for this sender
    ''' reads CSTOP, it moves the sender's SW packets to SR and stops polling. blnAllStopped starts
    ''' True, so a sender with no control rows counts as stopped on the first poll.
    ''' </summary>
    Private Sub tmrStopCheck_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrStopCheck.Tick
        '================================================================================
        Dim SqlReader As OleDbDataReader
        Dim strQuery As String = ""
        Dim strCommand As String = ""
        Dim blnAllStopped As Boolean

        ' Pauses the timer while the check runs; Start further down re-arms it only when another
        ' poll is needed.
        tmrStopCheck.Stop()

        blnAllStopped = True
        strQuery = "SELECT * FROM Comm_Control_Fingerprint_UC"
        strQuery += " WHERE SenderIPAddress = N'" & Replace(gSenderIPAddress, "'", "''") & "'"

        SqlReader = DatabaseHelper.cmdExcuteReader(strQuery)
        Do While SqlReader.Read
            strCommand = SqlReader("CommCommand").ToString
            ' Any other command, including RSTOP, keeps the poll going.
            If strCommand <> "CSTOP" Then
                blnAllStopped = False
            End If
        Loop
        SqlReader.Close()

        If blnAllStopped = True Then
            strQuery = "UPDATE Comm_Send_Packet_Fingerprint_UC"
            strQuery += " SET PacketStatus = N'SR'"
            ' This update filters on the IP address alone, so it also covers packets outside the
            ' command filter in m_SQLWHERE.
            strQuery += " WHERE SenderIPAddress = N'" & Replace(gSenderIPAddress, "'", "''") & "' AND PacketStatus = N'SW'"
            DatabaseHelper.cmdExcuteNonQuery(strQuery)

            tmrStopCheck.Enabled = False
        Else
            tmrStopCheck.Start()
        End If

    End Sub

    ''' <summary>
    ''' Close raises FormClosing, which may prompt and then deletes this sender's packets.
    ''' </summary>
    Private Sub lkExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lkExit.Click
        m_blnCancelUpload = False
        Me.Close()
    End Sub

    Private Sub grdCommStatus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles grdCommStatus.Click

    End Sub

    ''' <summary>
    ''' Toggles the result panel. Expanding it grows the form to 700 and loads the grid with the
    ''' current filter, while collapsing it shrinks the form to 320 without touching the grid.
    ''' </summary>
    Private Sub btViewResults_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btViewResults.Click
        '-- Show Communication Status Result
        '================================================================================
        LayoutControlGroup.BeginUpdate()

        If grpResultView.Expanded = False Then
            grpResultView.Expanded = True
            ' EndUpdate runs before the height change so the layout already reflects the new
            ' expanded state when the form resizes.
            LayoutControlGroup.EndUpdate()

            Me.Height = 700

            m_blnShowResult = True
            ShowCommunicationStatus(rgpReportType.SelectedIndex, gCommunicationType)
        Else
            grpResultView.Expanded = False
            LayoutControlGroup.EndUpdate()

            Me.Height = 320

            m_blnShowResult = False
        End If
    End Sub

    ''' <summary>
    ''' Stopping finishes later through tmrStopCheck, and results can be viewed in the meantime.
    ''' </summary>
    Private Sub btCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancel.Click
        '-- Cancel
        '================================================================================
        CancelCommunication()
        btViewResults.Enabled = True
    End Sub

    ''' <summary>
    ''' Also called with Nothing arguments by CalcCommunicationStatus for automatic retries. It
    ''' resets SE packets to SW, collapses the result view and restarts TimerRefresh so the re-sent
    ''' packets are counted again.
    ''' </summary>
    Private Sub btRetry_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btRetry.Click
        '-- Retry
        '================================================================================
        RetryCommunication()

        '-- Initial Panel Setting
        btViewResults.Enabled = False
        btRetry.Enabled = False

        '-- Initial Result View
        LayoutControlGroup.BeginUpdate()
        grpResultView.Expanded = False
        LayoutControlGroup.EndUpdate()

        '-- Initial Form Height
        Me.Height = 362

        '-- Initial Message Flag
        m_blnShowResult = False

        '-- Restart Calc Timer
        TimerRefresh.Enabled = True

    End Sub

    ''' <summary>
    ''' Reloads the grid whenever the filter changes. This includes the change
    ''' CalcCommunicationStatus makes when it selects index 3, but only if the index actually
    ''' differs.
    ''' </summary>
    Private Sub rgpReportType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rgpReportType.SelectedIndexChanged
        ShowCommunicationStatus(rgpReportType.SelectedIndex, gCommunicationType)
    End Sub

#End Region

#End Region

#Region " Private Sub "

    ''' <summary>
    ''' The Integer SelectedIndex arrives here implicitly converted to a string. The method maps it
    ''' to a status filter, fills a fresh DataSet through OleDbDataAdapter and binds it to the grid.
    ''' It then rewrites each row's PacketResult, PacketStatus and PacketCommand codes into
    ''' localized texts in place. Those rewritten texts are what gvCommStatus_RowCellStyle compares
    ''' against.
    ''' </summary>
    Private Sub ShowCommunicationStatus(ByVal strStatusType As String, ByVal strCommunicationType As String)
        Dim strQuery As String = ""
        Dim strCommCommand As String
        Dim strPacketResult As String
        Dim strPacketStatus As String
        Dim varCompare As Object
        Dim intFocusedRowHandle As Integer

        Cursor.Current = Cursors.WaitCursor

        ' For example, index 2 becomes "2", which maps to UPLOAD_FINISHED and adds " AND
        ' PacketStatus = N'SC'" below. A value outside 0 to 3 is left unchanged and used as the
        ' filter text as it stands.
        Select Case strStatusType
            Case "0"
                strStatusType = UPLOAD_ALL
            Case "1"
                strStatusType = "SR"
            Case "2"
                strStatusType = UPLOAD_FINISHED
            Case "3"
                strStatusType = "SE"
        End Select

        '-- Set Grid
        '=====================================================
        intFocusedRowHandle = gvCommStatus.FocusedRowHandle
        gvCommStatus.BeginUpdate()

        ' The column order fixes the indexes used below: 0 PacketIDX, 1 SenderIPAddress, 2
        ' ReaderName, 3 PacketCommand, 4 to 8 PacketData1 to PacketData5, 9 PacketStatus and 10
        ' PacketResult.
        strQuery = "SELECT"
        strQuery += " Comm_Send_Packet_Fingerprint_UC.PacketIDX, Comm_Send_Packet_Fingerprint_UC.SenderIPAddress,"
        strQuery += " System_Device_Reader_Fingerprint.ReaderName,"
        strQuery += " Comm_Send_Packet_Fingerprint_UC.PacketCommand,"
        strQuery += " Comm_Send_Packet_Fingerprint_UC.PacketData1, Comm_Send_Packet_Fingerprint_UC.PacketData2, Comm_Send_Packet_Fingerprint_UC.PacketData3,"
        strQuery += " Comm_Send_Packet_Fingerprint_UC.PacketData4, Comm_Send_Packet_Fingerprint_UC.PacketData5, "
        strQuery += " Comm_Send_Packet_Fingerprint_UC.PacketStatus, Comm_Send_Packet_Fingerprint_UC.PacketResult"
        ' The LEFT OUTER JOIN keeps packets whose TerminalID has no matching reader; their
        ' ReaderName is then null.
        strQuery += " FROM Comm_Send_Packet_Fingerprint_UC LEFT OUTER JOIN"
        strQuery += " System_Device_Reader_Fingerprint ON Comm_Send_Packet_Fingerprint_UC.TerminalID = System_Device_Reader_Fingerprint.FingerprintDeviceID"
        strQuery += m_SQLWHERE
        If strStatusType <> UPLOAD_ALL Then
            ' Added only for a specific status; UPLOAD_ALL leaves just m_SQLWHERE.
            strQuery += "             AND PacketStatus = N'" & strStatusType & "'"
        End If
        strQuery += " ORDER BY PacketIDX"

        Try
            Dim da As New OleDbDataAdapter(strQuery, DatabaseHelper.gDatabaseConnection)
            Dim ds As New DataSet()
            da.Fill(ds)
            grdCommStatus.DataSource = ds.Tables(0)
            gvCommStatus.OptionsBehavior.Editable = False

            gvCommStatus.Columns(0).Caption = "Packet IDX"
            gvCommStatus.Columns(1).Caption = "Sender IP Address"
            gvCommStatus.Columns(2).Caption = grd0001 '-- Command
            gvCommStatus.Columns(3).Caption = grd0002 '-- Error
            gvCommStatus.Columns(9).Caption = grd0003 '-- Time End
            gvCommStatus.Columns(10).Caption = grd0004 '-- Status

            ' All data columns are hidden first, so only the ones chosen by type below reappear.
            gvCommStatus.Columns(0).Visible = False
            gvCommStatus.Columns(1).Visible = False
            gvCommStatus.Columns(4).Visible = False
            gvCommStatus.Columns(5).Visible = False
            gvCommStatus.Columns(6).Visible = False
            gvCommStatus.Columns(7).Visible = False
            gvCommStatus.Columns(8).Visible = False

            ' CARDHOLDER shows PacketData1 and PacketData2 under the ID captions. Every other type
            ' shows only PacketData1.
            Select Case strCommunicationType
                Case "CARDHOLDER"
                    gvCommStatus.Columns(4).Visible = True
                    gvCommStatus.Columns(5).Visible = True
                    gvCommStatus.Columns(4).Caption = grd0101 '-- ID Format
                    gvCommStatus.Columns(5).Caption = grd0102 '-- ID Value
                Case Else
                    gvCommStatus.Columns(4).Visible = True
                    gvCommStatus.Columns(4).Caption = grd0005 '-- Data
            End Select

        Catch e As Exception
        End Try

        ' RowCount comes from the view, so only rows the view currently holds are translated.
        For i = 0 To gvCommStatus.RowCount - 1
            '-- PacketResult
            varCompare = gvCommStatus.GetRowCellValue(i, "PacketResult")
            ' For example, a stored "ER1001" is shown as the ER1001 text loaded from the XML. A
            ' code with no case is written back unchanged.
            Select Case varCompare
                Case UPLOAD_RESULT_OK
                    strPacketResult = OK0000
                Case "ER0001"
                    strPacketResult = ER0001
                Case "ER0002"
                    strPacketResult = ER0002
                Case "ER0003"
                    strPacketResult = ER0003
                Case "ER0004"
                    strPacketResult = ER0004
                Case "ER0005"
                    strPacketResult = ER0005
                Case "ER0006"
                    strPacketResult = ER0006
                Case "ER0007"
                    strPacketResult = ER0007
                Case "ER0008"
                    strPacketResult = ER0008
                Case "ER0009"
                    strPacketResult = ER0009
                Case "ER0010"
                    strPacketResult = ER0010
                Case "ER0011"
                    strPacketResult = ER0011
                Case "ER0012"
                    strPacketResult = ER0012
                Case "BS0000"
                    strPacketResult = BS0000
                Case "ER1000"
                    strPacketResult = ER1000
                Case "ER1001"
                    strPacketResult = ER1001
                Case "ER1002"
                    strPacketResult = ER1002
                Case "ER1003"
                    strPacketResult = ER1003
                Case "ER1004"
                    strPacketResult = ER1004
                Case "ER1099"
                    strPacketResult = ER1099
                Case "ER2001"
                    strPacketResult = ER2001
                Case "ER2002"
                    strPacketResult = ER2002
                Case "ER1100"
                    strPacketResult = ER1100
                Case "ER1101"
                    strPacketResult = ER1101
                Case "ER1102"
                    strPacketResult = ER1102
                Case "ER3001"
                    strPacketResult = ER3001
                Case "ER7001"
                    strPacketResult = ER7001
                Case "ER8000"
                    strPacketResult = ER8000
                Case "ER9000"
                    strPacketResult = ER9000
                Case "ER9001"
                    strPacketResult = ER9001
                Case "NR0000"
                    strPacketResult = NR0000
                Case "LE0000"
                    strPacketResult = LE0000
                Case "SD0000"
                    strPacketResult = SD0000
                Case "Cancel"
                    strPacketResult = stt0104
                    strPacketStatus = stt0104
                Case Else
                    strPacketResult = varCompare
            End Select
            gvCommStatus.SetRowCellValue(i, "PacketResult", strPacketResult)

            '-- PacketStatus
            varCompare = gvCommStatus.GetRowCellValue(i, "PacketStatus")
            ' An unrecognised or empty status falls to Else and displays as stt0101, the same as
            ' SW. For example, "SR" displays as stt0104.
            Select Case varCompare
                Case UPLOAD_REQUESTED
                    strPacketStatus = stt0101
                Case UPLOAD_FINISHED
                    strPacketStatus = stt0102
                Case "SE"
                    strPacketStatus = stt0103
                Case "SR"
                    strPacketStatus = stt0104
                Case Else
                    strPacketStatus = stt0101
            End Select
            gvCommStatus.SetRowCellValue(i, "PacketStatus", strPacketStatus)

            '-- PacketCommand
            varCompare = gvCommStatus.GetRowCellValue(i, "PacketCommand")
            ' REG shows IDR1, while UREG and URGA both show IDD0. Any other command is blanked.
            Select Case varCompare
                Case "REG"
                    strCommCommand = IDR1
                Case "UREG"
                    strCommCommand = IDD0
                Case "URGA"
                    strCommCommand = IDD0
                Case Else
                    strCommCommand = ""
            End Select
            gvCommStatus.SetRowCellValue(i, "PacketCommand", strCommCommand)
        Next i

        ' Column widths are fitted after the translation, so they size to the displayed texts
        ' rather than the raw codes.
        gvCommStatus.BestFitColumns()

        gvCommStatus.EndUpdate()

        gvCommStatus.FocusedRowHandle = intFocusedRowHandle
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Runs four COUNT queries under m_SQLWHERE: all, SW, SC and SE. It shows the totals and sets
    ''' the progress bar to finished over total, then decides the next step. Every packet SC closes
    ''' the form. Every packet SC or SE auto-retries or shows the failures. Anything else re-arms
    ''' the timer. TimerRefresh is switched off on entry and turned back on only in that last
    ''' branch, or through btRetry_Click.
    ''' </summary>
    Private Sub CalcCommunicationStatus()
        Dim SqlReader As OleDbDataReader
        Dim strQuery As String = ""
        Dim intAllCount As Integer = 0
        Dim intInProgressCount As Integer = 0
        Dim intCompletedCount As Integer = 0
        Dim intFailedCount As Integer = 0

        TimerRefresh.Enabled = False

        '-- 전체 건수
        strQuery = "SELECT COUNT(*) AS TOTALCOUNT FROM Comm_Send_Packet_Fingerprint_UC"
        strQuery += m_SQLWHERE
        SqlReader = DatabaseHelper.cmdExcuteReader(strQuery)
        Do While SqlReader.Read
            intAllCount = (SqlReader("TOTALCOUNT").ToString)
        Loop
        SqlReader.Close()
        ProgressBarControl.Properties.Minimum = 0
        ' The maximum equals the total. With zero packets the bar's range is 0 to 0.
        ProgressBarControl.Properties.Maximum = intAllCount
        ProgressBarControl.Properties.ShowTitle = True
        ProgressBarControl.Properties.PercentView = True

        '-- 진행중 건수
        strQuery = "SELECT COUNT(*) AS INPROGRESSCOUNT FROM Comm_Send_Packet_Fingerprint_UC"
        strQuery += m_SQLWHERE
        strQuery += " AND PacketStatus = 'SW'"
        SqlReader = DatabaseHelper.cmdExcuteReader(strQuery)
        Do While SqlReader.Read
            intInProgressCount = (SqlReader("INPROGRESSCOUNT").ToString)
        Loop
        SqlReader.Close()

        '-- 완료된 건수
        strQuery = "SELECT COUNT(*) AS COMPLETEDCOUNT FROM Comm_Send_Packet_Fingerprint_UC"
        strQuery += m_SQLWHERE
        strQuery += " AND PacketStatus = 'SC'"
        SqlReader = DatabaseHelper.cmdExcuteReader(strQuery)
        Do While SqlReader.Read
            intCompletedCount = (SqlReader("COMPLETEDCOUNT").ToString)
        Loop
        SqlReader.Close()

        '-- 오류건수
        strQuery = "SELECT COUNT(*) AS FAILEDCOUNT FROM Comm_Send_Packet_Fingerprint_UC"
        strQuery += m_SQLWHERE
        strQuery += " AND PacketStatus = 'SE'"
        SqlReader = DatabaseHelper.cmdExcuteReader(strQuery)
        Do While SqlReader.Read
            intFailedCount = (SqlReader("FAILEDCOUNT").ToString)
        Loop
        SqlReader.Close()

        '-- 종합적 Display
        teTotalCount.Text = intAllCount

        teInProgressCount.Text = intInProgressCount

        teCompletedCount.Text = intCompletedCount
        teFailedCount.Text = intFailedCount
        ' Red marks the failed count only when it is non-zero.
        If intFailedCount = 0 Then
            teFailedCount.ForeColor = teTotalCount.ForeColor
        Else
            teFailedCount.ForeColor = Color.Red
        End If

        ' Failed packets count as progress too. For example, 7 completed plus 2 failed out of 12
        ' shows 9 of 12, or 75%.
        ProgressBarControl.Position = intCompletedCount + intFailedCount


        '-- 마무리
        If intAllCount = intCompletedCount Then
            '-- 전체 건수 = 완료된 건수
            '-- 모두 Complete 한 경우
            TimerRefresh.Enabled = False
            ' Reached when every packet is SC, and also when the filter matches no rows, since 0
            ' equals 0. In that case an empty queue closes the form on the first tick.
            lkExit.Enabled = True
            btViewResults.Enabled = True
            btCancel.Enabled = False
            btRetry.Enabled = False
            ProgressBarControl.Position = intAllCount


            ' DoEvents lets the final numbers paint, and the half-second Sleep keeps them visible.
            ' Close then runs FormClosing, which deletes this sender's packets.
            Application.DoEvents()
            System.Threading.Thread.Sleep(500)

            Me.Close()
        ElseIf intAllCount = intCompletedCount + intFailedCount Then
            '-- 전체 건수 = 완료된 건수 + 오류건수
            '-- 일부 오류가 발생된 경우
            TimerRefresh.Enabled = False

            '-- 3번까지는 Auto Retry
            If m_AutoReuploadCount < 2 Then
                ' Every packet has ended and some failed. The counter starts at 0, so values 0 and
                ' 1 call btRetry_Click: two automatic retries in all. The next such pass skips to
                ' showing results. btRetry_Click re-enables TimerRefresh itself.
                btRetry_Click(Nothing, Nothing)
                m_AutoReuploadCount = m_AutoReuploadCount + 1
            Else
                ' If the panel is already open, the grid is reloaded with its current filter
                ' first.
                If m_blnShowResult Then
                    ShowCommunicationStatus(rgpReportType.SelectedIndex, gCommunicationType)
                End If

                ' Switches to failed-only, index 3, which maps to SE.
                rgpReportType.SelectedIndex = 3
                ' btViewResults_Click is a toggle, so it is called only while the panel is
                ' collapsed, to expand it and load the grid.
                If Not m_blnShowResult Then btViewResults_Click("", EventArgs.Empty)

                ' Every button is enabled, so the user can now cancel, retry manually or exit.
                lkExit.Enabled = True
                btViewResults.Enabled = True
                btCancel.Enabled = True
                btRetry.Enabled = True

                ' Reset so that a later manual Retry gets two more automatic retries.
                m_AutoReuploadCount = 0
            End If
        Else
            ' Packets are still pending, for example 10 in total with 6 completed and 2 failed, so
            ' the timer is re-armed for another count.
            TimerRefresh.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Deletes every row that matches m_SQLWHERE, whatever its status. It runs on each close that
    ''' is not vetoed, so nothing of this sender's queue survives the form.
    ''' </summary>
    Private Sub FinishCommunication()
        '-- Finish
        '========================================================================
        Dim strQuery As String = ""

        Cursor.Current = Cursors.WaitCursor
        strQuery = "DELETE FROM Comm_Send_Packet_Fingerprint_UC"
        strQuery += m_SQLWHERE
        DatabaseHelper.cmdExcuteNonQuery(strQuery)
        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Moves only SE packets back to SW within m_SQLWHERE; SC and SR rows are left alone. For
    ''' example, 7 SC and 3 SE become 7 SC and 3 SW, and the next count sees 3 in progress again.
    ''' </summary>
    Private Sub RetryCommunication()
        '========================================================================
        Dim strQuery As String = ""

        Cursor.Current = Cursors.WaitCursor
        strQuery = "UPDATE Comm_Send_Packet_Fingerprint_UC"
        strQuery += " SET PacketStatus = N'SW'"
        strQuery += m_SQLWHERE
        strQuery += " AND PacketStatus = N'SE'"
        DatabaseHelper.cmdExcuteNonQuery(strQuery)
        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' For each control row of this sender, an RSTART command is answered with CSTOP and a CSTART
    ''' command with RSTOP, both passed to CommunicationModuleControl_FingerprintUC. Rows holding
    ''' other commands are skipped. The packets are not changed here: tmrStopCheck later moves SW to
    ''' SR once every control row reads CSTOP.
    ''' </summary>
    Private Sub CancelCommunication()
        '-- Cancel
        '========================================================================
        Dim SqlReader As OleDbDataReader
        Dim strQuery As String = ""
        Dim strCommand As String = ""

        ' With a closed connection it returns before sending any command or arming tmrStopCheck.
        If gDatabaseConnection.State = ConnectionState.Closed Then
            Exit Sub
        End If

        strQuery = "SELECT * FROM Comm_Control_Fingerprint_UC"
        strQuery += " WHERE SenderIPAddress = N'" & Replace(gSenderIPAddress, "'", "''") & "'"

        SqlReader = DatabaseHelper.cmdExcuteReader(strQuery)
        Do While SqlReader.Read
            strCommand = SqlReader("CommCommand").ToString
            If strCommand = "RSTART" Then
                CommunicationModuleControl_FingerprintUC(gSenderIPAddress, "CSTOP")
            ElseIf strCommand = "CSTART" Then
                CommunicationModuleControl_FingerprintUC(gSenderIPAddress, "RSTOP")
            End If
        Loop
        SqlReader.Close()

        ' Starts the polling loop in tmrStopCheck_Tick, which keeps itself running until every
        ' control row has stopped.
        tmrStopCheck.Enabled = True

    End Sub


#End Region

End Class
