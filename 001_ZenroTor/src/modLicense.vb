' Checks the licenses of the application and its add-on modules, each identified by a three-digit
' software code. A user code is made by TripleDES-encrypting the software code joined to the
' machine's MAC address, hex-encoded, with one key. The activation code is the same text encrypted
' with a second key. License.xml holds, for each code, an element named X plus the code, whose
' first two children are the stored user and activation codes. CheckLicense reloads Setup.xml,
' which also loads the message texts and gLanguage, then reads License.xml, recomputes both codes,
' and opens the License dialog when the stored values are missing or differ. Results travel
' through module-level globals, so the order of calls matters. Two further functions use database
' queries to detect other connected clients and to count doors.
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports System.Management
Imports System.Text
Imports System.Xml
Imports System.Security.Cryptography
Imports ZenroTor.Crypto
Public Module modLicense

#Region "Constant - Software Information"
    Public Const SOFTWARE_VERSION As String = "2.03.00"
    Public Const SOFTWARE_VERSION_DEC As String = "20300"
    Public Const SOFTWARE_VERSION_TITLE As String = "v2.03.00." & ChrW(&H202D) & "2C318"
    Public Const COMPANY_TYPE As String = "FABRIKAM"
    Public Const SOFTWARE_TITLE As String = "VantagePoint"
    Public Const SOFTWARE_COMPANY As String = "Fabrikam Systems Inc."
    ''' <summary>
    ''' These are the same controller model strings that the door-layout Select Case matches
    ''' literally.
    ''' </summary>
    Public Const CONTROLLER_D2X As String = "VC2M"
    Public Const CONTROLLER_D4X As String = "VC4"
    Public Const CONTROLLER_D8X As String = "VC8"
    Public Const CONTROLLER_D2S As String = "VC2"
    Public Const EXPBOARD_AE16 As String = "AE16"
    Public Const EXPBOARD_RE16 As String = "RE16"
    Public Const SOFTWARE_OEM_CODE As String = "OEM_FABRIKAM"
    Public Const SOFTWARE_TYPE_ESSE As String = "(Express)"
    Public Const SOFTWARE_TYPE_PRO_SVR As String = "(Enterprise-Server)"
    Public Const SOFTWARE_TYPE_PRO_CLT As String = "(Enterprise-Client)"
#End Region

#Region "Constant - User License Code and Activation Code"
    ''' <summary>
    ''' These hold the codes computed on this machine, the codes read from License.xml, and the code
    ''' typed by the user; the checks compare these in pairs.
    ''' </summary>
    Public gUserCodeFromSystem As String
    Public gActivationCodeFromSystem As String
    Public gUserCodeFromXML As String
    Public gActivationCodeFromXML As String
    Public gActivationCodeFromUserInput As String
    Public gMacAddress As String

    ''' <summary>
    ''' Each software code names a License.xml element and a display name; for example, "100" reads
    ''' table X100 and maps to the time and attendance name in GetLicenseName.
    ''' </summary>
    Public Const gSmartX_Server As String = "000"
    Public Const gSmartX_Client As String = "001"
    Public Const gSmartTA As String = "100"
    Public Const gSmartVM As String = "101"
    Public Const gSmartMM As String = "102"
    Public Const gSmartIRIS As String = "200"
#End Region

#Region "User License Management"
    'Call the CheckLicense in every modules
    Dim msg0001 As String
    ''' <summary>
    ''' The msg0001 to msg0004 texts are filled by LoadLanguageXml through LoadSetupXml, which
    ''' CheckLicense calls before showing any of them.
    ''' </summary>
    Dim msg0002 As String
    Dim msg0003 As String
    Dim msg0004 As String
    Public gSWMain_Free = False
    Public gSWMain_Server = False
    Public gSWMain_Client = True
    Public gSWModule_VM As Boolean = True
    Public gSWModule_MM As Boolean = True
    Public gSWModule_IRIS As Boolean = True

    ''' <summary>
    ''' CheckLicense sets these just before showing the License dialog, so the dialog can read which
    ''' code and name are being licensed.
    ''' </summary>
    Public gStrLicenceName As String = ""
    Public gStrSWCode As String = ""

    ''' <summary>
    ''' A code not listed returns an empty string.
    ''' </summary>
    Public Function GetLicenseName(ByVal strSWCode As String) As String
        Dim strLicenseName As String = ""

        Select Case strSWCode
            Case gSmartX_Server
                strLicenseName = "VantagePoint(Professional-Server)"
            Case gSmartX_Client
                strLicenseName = "VantagePoint(Professional-Client)"
            Case gSmartTA
                strLicenseName = "Time/Attendance Module"
            Case gSmartVM
                strLicenseName = "Video Integration Module"
            Case gSmartMM
                strLicenseName = "Meal Management Module"
            Case gSmartIRIS
                strLicenseName = "Iris Management Module"
        End Select

        Return strLicenseName

    End Function

    'Create user license code
    Public Sub CreateUserLicenseCode(ByVal strSWCode As String)

        Dim type As Crypto.Algorithm
        Dim strOrgText As String = String.Empty
        Dim strKey As String = String.Empty
        Dim vectorKey As String = String.Empty

        type = Crypto.Algorithm.TripleDES
        ' Algorithm
        Crypto.EncryptionAlgorithm = type

        ' If the MAC lookup returns empty, msg0001 is shown and no code is produced, and
        ' gUserCodeFromSystem keeps its earlier value.
        gMacAddress = Replace(GetMacAddressNetworkConnected, ":", "")

        ' The plain text is the software code followed by the MAC; for example, "100" and
        ' "001122AABBCC" give "100001122AABBCC".
        strOrgText = strSWCode + gMacAddress

        If gMacAddress = "" Then
            MsgBox(msg0001, MsgBoxStyle.Information, SOFTWARE_TITLE)
            Exit Sub
        End If

        strKey = ""
        vectorKey = "<USER_CODE_KEY>"

        ' Set the encoding type and key
        Crypto.Encoding = EncodingType.HEX
        ' Crypto is shared static state, so the algorithm, encoding and key are set on every call
        ' and Crypto.Clear runs afterward on both paths.
        Crypto.Key = vectorKey


        ' On success the hex ciphertext is read back from Crypto.Content; on failure the exception
        ' message is shown and the global keeps its previous value.
        If Crypto.EncryptString(strOrgText) Then
            gUserCodeFromSystem = Crypto.Content
        Else
            MsgBox(Crypto.CryptoException.Message, MsgBoxStyle.Information, SOFTWARE_TITLE)
        End If

        Crypto.Clear()
    End Sub

    'Create activation code
    Public Sub CreateActivationCode(ByVal strSWCode As String)

        ' These are the same steps as CreateUserLicenseCode but with the activation key, so the
        ' valid activation code can be recomputed on this machine from the software code and MAC
        ' alone.
        Dim type As Crypto.Algorithm
        Dim strOrgText As String = String.Empty
        Dim strKey As String = String.Empty
        Dim vectorKey As String = String.Empty

        type = Crypto.Algorithm.TripleDES
        ' Algorithm
        Crypto.EncryptionAlgorithm = type

        gMacAddress = Replace(GetMacAddressNetworkConnected, ":", "")

        strOrgText = strSWCode + gMacAddress

        If gMacAddress = "" Then
            MsgBox(msg0001, MsgBoxStyle.Information, SOFTWARE_TITLE)
            Exit Sub
        End If

        strKey = ""
        vectorKey = "<ACTIVATION_CODE_KEY>"

        ' Set the encoding type and key
        Crypto.Encoding = EncodingType.HEX
        Crypto.Key = vectorKey


        If Crypto.EncryptString(strOrgText) Then
            ' SaveLicenseXml compares this result with the user's input, and CheckLicense compares
            ' it with the stored value.
            gActivationCodeFromSystem = Crypto.Content
        Else
            MsgBox(Crypto.CryptoException.Message, MsgBoxStyle.Information, SOFTWARE_TITLE)
        End If

        Crypto.Clear()
    End Sub

    'Load XML into license code variables
    Public Sub LoadLicenseXML(ByVal strSWCode As String)
        Dim strFileName As String = ""
        Dim data As New DataSet()
        Dim table As New DataTable()
        Dim row As DataRow

        strFileName = System.Windows.Forms.Application.StartupPath + "/License.xml"

        data = XmlHelper.ReadXMLFile(strFileName)
        Cursor.Current = Cursors.WaitCursor

        For Each table In data.Tables
            For Each row In table.Rows
                ' Tables are matched by the name X plus the code, and items 0 and 1 are taken as
                ' the user and activation codes; if no table matches, both FromXML globals keep
                ' their earlier values.
                If table.TableName = "X" & strSWCode Then
                    gUserCodeFromXML = row.Item(0).ToString
                    gActivationCodeFromXML = row.Item(1).ToString
                End If
            Next
        Next
    End Sub

    'Save the license code into license.XML
    Public Sub SaveLicenseXml(ByVal strSWCode As String)
        Dim strFilename As String = ""

        Dim objNode As System.Xml.XmlNode
        Dim objNodeList As System.Xml.XmlNodeList
        Dim objDoc As System.Xml.XmlDocument = New System.Xml.XmlDocument()

        Dim objWriter As Xml.XmlTextWriter

        Try
            strFilename = System.Windows.Forms.Application.StartupPath + "\License.xml"
            objDoc.Load(strFilename)

            ' "//X" plus the code selects every such element anywhere in the file; each one gets
            ' this machine's user code in its first child and the entered activation code in its
            ' second.
            objNodeList = objDoc.SelectNodes("//X" & strSWCode)
            For Each objNode In objNodeList
                'Update the values of the first two child nodes

                objNode.FirstChild.InnerText = gUserCodeFromSystem
                objNode.FirstChild.NextSibling.InnerText = gActivationCodeFromUserInput
            Next

            objDoc.PreserveWhitespace = True
            ' The file is rewritten in UTF-8 before the entered code is checked, so a wrong code
            ' is stored too; the next CheckLicense will find it unequal and show the dialog again.
            objWriter = New Xml.XmlTextWriter(strFilename, System.Text.Encoding.UTF8)
            objDoc.WriteTo(objWriter)
            objWriter.Close()

            ' This recomputes the expected activation code for this machine and compares it with
            ' the user's input to choose the success or failure message.
            CreateActivationCode(strSWCode)
            If gActivationCodeFromUserInput = gActivationCodeFromSystem Then
                MsgBox(msg0002, MsgBoxStyle.Information, SOFTWARE_TITLE)
            Else
                MsgBox(msg0004, MsgBoxStyle.Exclamation, SOFTWARE_TITLE)
            End If
        Catch ex As Exception
            ' Any exception, such as a missing file or missing child node, is shown as its full
            ' text.
            MsgBox(ex.ToString, MsgBoxStyle.Exclamation, SOFTWARE_TITLE)
        End Try

    End Sub

    'Check the license code and activation code is correct or not
    Public Function CheckLicense(ByVal strSWCode As String) As Boolean
        Dim fmLicense As License = New License()

        ' Setup.xml is reloaded on every check, which sets gLanguage and the message texts before
        ' any MsgBox below.
        LoadSetupXml()

        LoadLicenseXML(strSWCode)

        ' When either stored code is missing, this machine's user code is computed for the dialog,
        ' msg0003 and the License dialog are shown, and the check fails.
        If gUserCodeFromXML = "" Or gActivationCodeFromXML = "" Then
            CreateUserLicenseCode(strSWCode)
            MsgBox(msg0003, MsgBoxStyle.Exclamation, SOFTWARE_TITLE)
            gStrSWCode = strSWCode
            gStrLicenceName = GetLicenseName(strSWCode)
            fmLicense.ShowDialog()
            Return False
        ElseIf gUserCodeFromXML <> "" And gUserCodeFromXML <> "" Then
            CreateUserLicenseCode(strSWCode)
            CreateActivationCode(strSWCode)

            ' A stored user code that differs from the recomputed one, for example a file copied
            ' from a machine with another MAC, is rejected.
            If gUserCodeFromXML <> gUserCodeFromSystem Then
                MsgBox(msg0003, MsgBoxStyle.Exclamation, SOFTWARE_TITLE)
                gStrSWCode = strSWCode
                gStrLicenceName = GetLicenseName(strSWCode)
                fmLicense.ShowDialog()
                Return False
            Else
                ' The check passes only when both stored codes equal the recomputed ones.
                If gActivationCodeFromXML = gActivationCodeFromSystem Then
                    Return True
                Else
                    MsgBox(msg0003, MsgBoxStyle.Exclamation, SOFTWARE_TITLE)
                    gStrSWCode = strSWCode
                    gStrLicenceName = GetLicenseName(strSWCode)
                    fmLicense.ShowDialog()
                    Return False
                End If

            End If
        Else
            Return True
        End If

    End Function

    'Load language into message variables
    Private Sub LoadLanguageXml(ByVal strLanguageFile As String)
        Dim strFilename As String = ""
        Dim i As Integer = 0
        Dim data As New DataSet()
        Dim table As New DataTable()

        ' The language file name comes from the language table of Setup.xml.
        strFilename = System.Windows.Forms.Application.StartupPath + "/" & strLanguageFile

        data = XmlHelper.ReadXMLFile(strFilename)

        For Each table In data.Tables
            For Each row As DataRow In table.Rows
                If table.TableName = "LicenseModule" Then
                    msg0001 = row("msg0001").ToString.Trim
                    msg0002 = row("msg0002").ToString.Trim
                    msg0003 = row("msg0003").ToString.Trim
                    msg0004 = row("msg0004").ToString.Trim
                End If
            Next
        Next
    End Sub

    Private Sub LoadSetupXml()
        Dim strFilename As String = ""
        Dim data As New DataSet()
        Dim table As New DataTable()

        strFilename = System.Windows.Forms.Application.StartupPath + "/Setup.xml"

        data = XmlHelper.ReadXMLFile(strFilename)

        For Each table In data.Tables
            For Each row As DataRow In table.Rows
                If table.TableName = "language" Then
                    ' Only the first column of rows in the "language" table is used; with several
                    ' rows the last one wins.
                    LoadLanguageXml(row(0).ToString)
                    gLanguage = row(0).ToString
                End If
            Next
        Next
    End Sub

    'Check whether any other client is connected
    Public Function CheckClientConnection() As Boolean
        Dim objResult As Object
        ' The query lists host names of SQL Server sessions whose program name is the
        ' application's name; the scalar call reads only the first row's first column.
        Dim strSQL As String = "SELECT s.hostname FROM sys.sysprocesses S, sys.dm_exec_connections C WHERE s.spid = c.session_id " & _
            "AND s.program_name =  N'VantagePoint'"

        ' With a closed connection nothing is queried and the result is False.
        If gDatabaseConnection.State = ConnectionState.Closed Then
            Return False
        End If

        objResult = cmdExcuteScalar(strSQL)

        If objResult = Nothing Then
            Return False
        Else
            ' The comparison is case-insensitive against this machine's host name, and only the
            ' first returned row is looked at.
            If UCase(GetHostName) = UCase(Trim(objResult.ToString)) Then
                Return False
            Else
                Return True
            End If
        End If
    End Function

    'Check the data base and get how many datas
    Public Function CheckDoorLimitation() As Boolean
        Dim objResult As Object
        Dim strSQL As String = "SELECT COUNT(*) FROM System_Device_Door"

        If gDatabaseConnection.State = ConnectionState.Closed Then
            Return False
        End If

        objResult = cmdExcuteScalar(strSQL)

        If objResult = Nothing Then
            Return False
        Else
            ' More than 32 door rows returns True; for example, 33 gives True and 32 gives False.
            If CDbl(objResult.ToString) > 32 Then
                Return True
            Else
                Return False
            End If
        End If
    End Function
#End Region

End Module
