Imports DevExpress.Utils

''' <summary>
''' Brings the database schema up to date at start-up. It reads the stored version, applies every
''' block whose threshold is above it, and writes a fixed version at the end.
''' </summary>
Module ManageUpgradedDatabase

    ''' <summary>
    ''' Filled by LoadLanguageXml from the language file before any upgrade step runs.
    ''' </summary>
    Private strLocationArea, strLocationFloor As String
    ''' <summary>
    ''' Header and footer text for the wait dialog. They stay Nothing if the language file has no
    ''' commonMessage table.
    ''' </summary>
    Private msg0901, msg0801 As String
    ''' <summary>
    ''' Localized text written over the fingerprint model names. It stays Nothing if the language
    ''' file has no SetupFormItem table.
    ''' </summary>
    Private itm2001 As String

    ''' <summary>
    ''' Reads the language file into a DataSet and copies the few strings the upgrade needs. Tables
    ''' with other names are ignored.
    ''' </summary>
    Private Sub LoadLanguageXml(ByVal strLanguageFile As String)
        ' Holds the language file's full path. It is rebuilt from Application.StartupPath before
        ' use, so the empty start value is never read.
        Dim strLanguageFileFullPath As String = ""
        ' oDs is replaced by whatever XmlHelper.ReadXMLFile returns, so every table scanned below
        ' comes from that call and not from this new DataSet.
        Dim oDs As DataSet = New DataSet
        ' Declared here because the outer For Each below uses this variable as its control
        ' variable instead of declaring its own. After the loop it still refers to the last table
        ' visited.
        Dim oDatatableParent As DataTable = New DataTable

        ' The file must sit beside the executable. Windows accepts the forward slash as a path
        ' separator.
        strLanguageFileFullPath = Application.StartupPath + "/" + strLanguageFile
        ' The loop below reads oDs.Tables. A Nothing result here would throw a
        ' NullReferenceException there, after the wait cursor is set and before any of the
        ' module's string fields is assigned.
        oDs = XmlHelper.ReadXMLFile(strLanguageFileFullPath)

        ' The wait cursor covers only the loop over the parsed tables.
        Cursor.Current = Cursors.WaitCursor

        ' Tables are matched only by TableName. Any other table is still walked row by row but
        ' contributes nothing, so extra tables in the language file cost time and nothing else.
        For Each oDatatableParent In oDs.Tables
            ' An empty matching table has no rows, so the fields it would fill keep their previous
            ' value. On the first call that value is Nothing, which UpgradeDatabase then sees for
            ' the dialog texts or the model name.
            For Each oDataRow As DataRow In oDatatableParent.Rows
                ' If a table has several rows, each row overwrites the previous values, so the
                ' last row wins. A matching table that lacks one of these columns makes the
                ' indexer throw, and the exception leaves UpgradeDatabase before any step runs.
                If oDatatableParent.TableName = "ManagementForm" Then
                    ' ToString turns a DBNull cell into an empty string and Trim removes
                    ' surrounding whitespace. A blank cell therefore yields "" rather than Nothing
                    ' once this table is present.
                    strLocationArea = oDataRow("lbDrLocationArea").ToString.Trim
                    ' The floor text is trimmed the same way as the area text, so padding in the
                    ' language file never reaches the stored strings.
                    strLocationFloor = oDataRow("lbDrLocationFloor").ToString.Trim
                ElseIf oDatatableParent.TableName = "commonMessage" Then
                    ' After this assignment the field is a String and never Nothing, even for an
                    ' empty cell, because DBNull.ToString returns an empty string. An empty cell
                    ' gives the dialog an empty text.
                    msg0901 = oDataRow("msg0901").ToString.Trim
                    msg0801 = oDataRow("msg0801").ToString.Trim
                ElseIf oDatatableParent.TableName = "SetupFormItem" Then
                    ' itm2001 feeds the FingerprintModel UPDATE in the 11400 block. Once this line
                    ' runs it is a trimmed String, so the If(itm2001, "") fallback there matters
                    ' only when no SetupFormItem row was read.
                    itm2001 = oDataRow("itm2001").ToString.Trim
                End If
            Next
        Next

        ' Reached only when both loops finish. An exception from a row indexer leaves the method
        ' before this line, so in that case the cursor is not reset here.
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Applies the schema changes for each release whose threshold is above the stored version,
    ''' then records the new version. All steps run on the calling thread while the wait dialog is
    ''' shown.
    ''' </summary>
    Public Sub UpgradeDatabase()
        ' A single variable holds each command in turn. Every statement below builds a new
        ' OleDbCommand on the shared connection and overwrites this reference, so it only ever
        ' points at the most recent command.
        Dim oCmd As OleDb.OleDbCommand
        ' strQuery is rebuilt from scratch for each statement. Every statement starts with a plain
        ' assignment before its concatenations, so no text carries over from the one before.
        Dim strQuery As String = ""
        ' Typed Object so that the Nothing and DBNull checks below can be applied to whatever
        ' cmdExcuteScalar returns before anything is converted to text.
        Dim objAppVer As Object
        ' strAppVer is the only value the three version thresholds test. It is assigned on every
        ' path through the Try below, including the Catch, so it is never read unset.
        Dim strAppVer As String

        ' The language strings must load first, because the dialog header and footer below are
        ' read from them.
        LoadLanguageXml(Common.gLanguage)

        ' header and footer are passed by position to the WaitDialogForm constructor, header
        ' first. Swapping these two lines would swap which text appears in which part of the
        ' dialog.
        Dim header As String = msg0801
        Dim footer As String = msg0901
        ' Size takes width first, then height, so the dialog is a wide, short strip of 1200 by 80
        ' pixels.
        Dim size As Size = New Size(1200, 80)

        ' Using disposes the wait dialog when the steps finish, including when an exception leaves
        ' the block.
        Using formWait As DevExpress.Utils.WaitDialogForm = New WaitDialogForm(header, footer, size)

            'Preparing update the table...
            strQuery = "CREATE TABLE [App_Info]("
            ' APP_TITLE holds the title literal written at the end of this method. Only AP_VERSION
            ' is read back to choose the upgrade blocks.
            strQuery = strQuery & " [APP_TITLE] [nvarchar](255) NULL,"
            ' AP_VERSION is nvarchar(10). The five-character version written at the end fits,
            ' while a value over ten characters would make that final INSERT fail and leave the
            ' table empty after the DELETE.
            strQuery = strQuery & " [AP_VERSION] [nvarchar](10) NULL"
            ' ON [PRIMARY] places the table on the primary filegroup, as every CREATE in this
            ' method does.
            strQuery = strQuery & " ) ON [PRIMARY]"
            ' App_Info must exist before the version is read. On every start after the first, this
            ' CREATE fails because the table is already there, and the empty Catch ignores that.
            Try
                ' Commands run on DatabaseHelper.gDatabaseConnection, which must already be open.
                ' On a closed connection ExecuteNonQuery throws InvalidOperationException, and the
                ' empty Catch swallows that like any SQL error.
                oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                ' The row count ExecuteNonQuery returns is discarded here and in every step below.
                ' Whether a step succeeded is never recorded anywhere.
                oCmd.ExecuteNonQuery()
            Catch
            End Try

            ' Reads the version that the end of this method writes. It is the only input that
            ' decides which blocks below run.
            objAppVer = DatabaseHelper.cmdExcuteScalar("SELECT AP_VERSION FROM App_Info")
            Try
                ' No row (Nothing), a null AP_VERSION (DBNull) and any exception raised during the
                ' check all become "". That is below every threshold, so all upgrade blocks run.
                If objAppVer = Nothing Then
                    ' Example: on a freshly created App_Info with no row the scalar is Nothing and
                    ' strAppVer becomes "". "" is below "11400", "11500" and "20300", so all three
                    ' blocks run in that order.
                    strAppVer = ""
                Else
                    ' IsDBNull covers a row whose AP_VERSION is NULL.
                    If IsDBNull(objAppVer) Then
                        strAppVer = ""
                    Else
                        ' Example: a stored "11500" stays "11500". It fails the "11400" test but
                        ' passes the "11500" and "20300" tests, so only the last two blocks run.
                        strAppVer = objAppVer.ToString()
                    End If
                End If
            Catch
                ' A failed read is treated like a new database, so every block runs.
                strAppVer = ""
            End Try


            ' Versions are compared as strings, character by character, not as numbers. "" sorts
            ' below "11400", so a new or unreadable version runs every block. A stored "11400"
            ' skips this block but runs the two after it. Stored versions must keep five digits
            ' for the thresholds to order correctly: "9999" compares above "11400" because '9'
            ' sorts after '1'.
            If strAppVer < "11400" Then
                ' MapLocationFloor is nvarchar(10) in this table, while System_Map_Detail below
                ' gives its floor column 50 characters. A floor text longer than ten characters
                ' therefore fits a detail row but not a master row.
                strQuery = "CREATE TABLE System_Map_Master("
                ' IDENTITY(1,1) numbers rows 1, 2, 3 and so on. Numbers taken by failed inserts
                ' are not reused, so gaps in IDX are possible.
                strQuery = strQuery & "[IDX] [bigint] IDENTITY(1,1) NOT NULL,"
                strQuery = strQuery & "[MapLocationArea] [nvarchar](50) NULL,"
                strQuery = strQuery & "[MapLocationFloor] [nvarchar](10) NULL,"
                strQuery = strQuery & "[MapImage] [image] NULL,"
                ' Width and height are plain int columns beside the image bytes. The image's
                ' dimensions are stored separately from the picture and must be kept in step by
                ' whatever code writes the row.
                strQuery = strQuery & "[MapImageWidth] [int] NULL,"
                strQuery = strQuery & "[MapImageHeight] [int] NULL,"
                strQuery = strQuery & "[MapIconSize] [int] NULL,"
                ' MapSizeMode and MapEnable are one-character text flags. A longer value makes the
                ' INSERT or UPDATE that writes it fail with a truncation error.
                strQuery = strQuery & "[MapSizeMode] [nvarchar](1) NULL,"
                strQuery = strQuery & "[MapEnable] [nvarchar](1) NULL,"
                ' The key is clustered on the identity IDX, so rows are stored in insertion order.
                strQuery = strQuery & "CONSTRAINT [PK_System_Map_Master] PRIMARY KEY CLUSTERED"
                strQuery = strQuery & "("
                ' Asc orders the clustered index by ascending IDX. SQL keywords are
                ' case-insensitive, so Asc and ASC in other tables behave alike.
                strQuery = strQuery & " [IDX] Asc"
                ' With IGNORE_DUP_KEY = OFF, an INSERT that repeats a key value raises an error
                ' and inserts nothing, instead of skipping the duplicate with a warning. Every
                ' keyed table in this method uses the same option.
                strQuery = strQuery & ")WITH (PAD_INDEX  = OFF, STATISTICS_NORECOMPUTE  = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS  = ON, ALLOW_PAGE_LOCKS  = ON) ON [PRIMARY]"
                ' TEXTIMAGE_ON is accepted here only because MapImage is an image column. SQL
                ' Server rejects the clause on a table with no text, ntext, image or max-length
                ' column, and that failure would be ignored.
                strQuery = strQuery & ") ON [PRIMARY] TEXTIMAGE_ON [PRIMARY]"
                ' Every statement runs in its own Try with an empty Catch. A table or column that
                ' already exists makes a CREATE or ADD fail and be skipped, which is what lets a
                ' block rerun. Any other error is skipped the same way, and the following
                ' statements still run.
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' This table has neither a primary key nor a foreign key. Nothing at the database
                ' level ties its rows to System_Map_Master, so a row can name an area and floor
                ' that has no master row.
                strQuery = "CREATE TABLE System_Map_Detail("
                ' IDX here is a plain nullable bigint, not an identity, so the caller must supply
                ' its value.
                strQuery = strQuery & "[IDX] [bigint] NULL,"
                strQuery = strQuery & "[MapLocationArea] [nvarchar](50) NULL,"
                strQuery = strQuery & "[MapLocationFloor] [nvarchar](50) NULL,"
                ' MapItemType holds up to ten characters. The 11500 block later adds ExpBoardType
                ' and ExpBoardIndex to this same table.
                strQuery = strQuery & "[MapItemType] [nvarchar](10) NULL,"
                strQuery = strQuery & "[MapItemPositionX] [int] NULL,"
                strQuery = strQuery & "[MapItemPositionY] [int] NULL,"
                ' SystemWorkID, DeviceID and ItemID are three-character text identifiers.
                ' SystemWorkID and DeviceID have this same width in nearly every table created in
                ' this method.
                strQuery = strQuery & "[SystemWorkID] [nvarchar](3) NULL,"
                strQuery = strQuery & "[DeviceID] [nvarchar](3) NULL,"
                strQuery = strQuery & "[ItemID] [nvarchar](3) NULL"
                strQuery = strQuery & ") ON [PRIMARY]"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' This table is dropped again later in this same block. After the block only
                ' System_Device_Global_AntiPassback remains.
                strQuery = "CREATE TABLE System_Device_Global_Anti_Passback("
                ' ID is an identity, but this CREATE declares no primary key. The table is a heap,
                ' and no uniqueness is enforced on any column.
                strQuery = strQuery & "[ID] [bigint] IDENTITY(1,1) NOT NULL,"
                strQuery = strQuery & "[SystemWorkID] [nvarchar](3) NULL,"
                strQuery = strQuery & "[DeviceID] [nvarchar](3) NULL,"
                strQuery = strQuery & "[DoorID] [nvarchar](3) NULL,"
                strQuery = strQuery & "[ReaderID] [nvarchar](3) NULL,"
                ' The five Allowed* columns mirror the five identifying columns before them. The
                ' replacement table later in this block uses APB* names for the same positions and
                ' adds APBPermitDeny.
                strQuery = strQuery & "[AllowedSystemWorkID] [nvarchar](3) NULL,"
                strQuery = strQuery & "[AllowedDeviceID] [nvarchar](3) NULL,"
                strQuery = strQuery & "[AllowedGlobalDeviceID] [nvarchar](3) NULL,"
                strQuery = strQuery & "[AllowedDoorID] [nvarchar](3) NULL,"
                strQuery = strQuery & "[AllowedReaderID] [nvarchar](3) NULL,"
                ' Three audit columns close the table: a datetime, a login ID of up to 20
                ' characters and an IP text of up to 20 characters. Most tables in this method
                ' carry the same trio.
                strQuery = strQuery & "[LastUpdateDateTime] [datetime] NULL,"
                strQuery = strQuery & "[LastUpdateLoginID] [nvarchar](20) NULL,"
                strQuery = strQuery & "[LastUpdateIP] [nvarchar](20) NULL"
                strQuery = strQuery & ") ON [PRIMARY]"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try


                ' Unlike the anti-passback table above, this one is not dropped later in the
                ' block. It remains afterwards with its Related* columns and no primary key.
                strQuery = "CREATE TABLE System_Device_Global_Arm_Disarm("
                strQuery = strQuery & "[ID] [bigint] IDENTITY(1,1) NOT NULL,"
                strQuery = strQuery & "[SystemWorkID] [nvarchar](3) NULL,"
                strQuery = strQuery & "[DeviceID] [nvarchar](3) NULL,"
                strQuery = strQuery & "[DoorID] [nvarchar](3) NULL,"
                strQuery = strQuery & "[ReaderID] [nvarchar](3) NULL,"
                strQuery = strQuery & "[RelatedSystemWorkID] [nvarchar](3) NULL,"
                strQuery = strQuery & "[RelatedDeviceID] [nvarchar](3) NULL,"
                strQuery = strQuery & "[RelatedGlobalDeviceID] [nvarchar](3) NULL,"
                strQuery = strQuery & "[RelatedDoorID] [nvarchar](3) NULL,"
                strQuery = strQuery & "[RelatedReaderID] [nvarchar](3) NULL,"
                strQuery = strQuery & "[LastUpdateDateTime] [datetime] NULL,"
                strQuery = strQuery & "[LastUpdateLoginID] [nvarchar](20) NULL,"
                strQuery = strQuery & "[LastUpdateIP] [nvarchar](20) NULL"
                strQuery = strQuery & ") ON [PRIMARY]"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' A column added with ALTER ADD and no default starts as NULL on every existing
                ' row. This one gets no backfill.
                strQuery = "ALTER TABLE System_Device_Output ADD OutputTimescheduleOption nvarchar(1)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' If this ADD fails and the column does not exist, the UPDATE that follows fails
                ' too, because it names DoorEnable, and both failures are ignored.
                strQuery = "ALTER TABLE System_Device_Door ADD DoorEnable nvarchar(1)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' This UPDATE must follow the ADD above: it backfills existing doors with '1'. No
                ' default is declared, so rows inserted later are NULL unless the inserting code
                ' sets the column. Only NULL rows change, so a rerun leaves stored values alone.
                strQuery = "UPDATE System_Device_Door"
                ' Because the ADD ran as its own command, the new column is already visible when
                ' this UPDATE is compiled. Sent in a single batch with the ADD, SQL Server would
                ' reject the column name.
                strQuery = strQuery & " SET DoorEnable = '1'"
                strQuery = strQuery & " WHERE DoorEnable IS NULL"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' System_Device_Reader_Fingerprint later declares its own ReaderEnable as bit, so
                ' the two reader tables hold this flag in different types, text '1' here and 1
                ' there.
                strQuery = "ALTER TABLE System_Device_Reader ADD ReaderEnable nvarchar(1)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' This is the same backfill as for doors: existing readers become '1', and values
                ' already set are kept.
                strQuery = "UPDATE System_Device_Reader"
                strQuery = strQuery & " SET ReaderEnable = '1'"
                strQuery = strQuery & " WHERE ReaderEnable IS NULL"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' This is the third add-then-backfill pair. Each pair must keep the ADD first,
                ' since the UPDATE names the column that the ADD creates.
                strQuery = "ALTER TABLE System_Device_Input ADD InputEnable nvarchar(1)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' Existing inputs become '1'. Rows that already have a value keep it.
                strQuery = "UPDATE System_Device_Input"
                strQuery = strQuery & " SET InputEnable = '1'"
                strQuery = strQuery & " WHERE InputEnable IS NULL"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' OutputEnable is added after OutputTimescheduleOption. Only OutputEnable is
                ' backfilled with '1' below, and the schedule option column stays NULL on existing
                ' outputs.
                strQuery = "ALTER TABLE System_Device_Output ADD OutputEnable nvarchar(1)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' Existing outputs become '1'. Rows that already have a value keep it.
                strQuery = "UPDATE System_Device_Output"
                strQuery = strQuery & " SET OutputEnable = '1'"
                strQuery = strQuery & " WHERE OutputEnable IS NULL"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try


                ' ALTER COLUMN fails if a stored value cannot convert to bigint or if an index or
                ' constraint depends on the column. The failure is ignored and the column keeps
                ' its old type. The two statements below behave the same way.
                strQuery = "ALTER TABLE Log_Device_Normal ALTER COLUMN LogCompanyID bigint"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                strQuery = "ALTER TABLE Log_Device_Normal ALTER COLUMN LogDepartmentID bigint"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                strQuery = "ALTER TABLE Log_Device_Normal ALTER COLUMN LogTitleID bigint"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' Deleting first leaves the admin rows at exactly the eleven inserted below,
                ' instead of adding to whatever was there.
                strQuery = "DELETE FROM Security_User_Detail"
                ' The UserID match follows the column's collation. Under a case-insensitive
                ' collation, rows stored as 'Admin' or 'ADMIN' are deleted too.
                strQuery = strQuery & " WHERE UserID = 'admin'"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' UserApplication and UserApplicationName both get the application index as text,
                ' one row for each application from APP_WIZARD to APP_MEAL_REPORT.
                For intIndex As Integer = APP_WIZARD To APP_MEAL_REPORT
                    ' Each application index gets its own INSERT inside its own Try, so a failure
                    ' for one index does not stop the rows for the others. If APP_MEAL_REPORT were
                    ' below APP_WIZARD, the loop body would not run at all.
                    strQuery = "INSERT INTO Security_User_Detail"
                    ' Six columns are listed and six values follow. Five are literals written into
                    ' the SQL text, and LastUpdateLoginID alone is supplied as a parameter.
                    strQuery = strQuery & " (UserID, UserApplication, UserApplicationName, LastUpdateDateTime, LastUpdateLoginID, LastUpdateIP)"
                    strQuery = strQuery & " VALUES("
                    ' intIndex is a loop integer, so splicing it into the SQL adds only digits.
                    ' The timestamp is the local clock formatted as text in the yyyy-MM-dd
                    ' HH:mm:ss pattern.
                    strQuery = strQuery & " N'admin', N'" & intIndex & "', N'" & intIndex & "', N'" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "', ?, N'127.0.0.1')"
                    Try
                        oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                        ' OLE DB binds ? placeholders by position and ignores the parameter name,
                        ' so this parameter must stay matched to the single ?. A Nothing login ID
                        ' is sent as "".
                        oCmd.Parameters.AddWithValue("@LastUpdateLoginID", If(Common.gLoginID, ""))
                        oCmd.ExecuteNonQuery()
                    Catch
                    End Try
                Next

                ' FirmwareVersion is nvarchar(10). Like every ADD in this method it is nullable
                ' and starts as NULL on existing devices.
                strQuery = "ALTER TABLE System_Device ADD FirmwareVersion nvarchar(10)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' ReaderFuncType is added before its backfill. Unlike the Enable backfills above,
                ' that UPDATE also treats an empty string as a missing value.
                strQuery = "ALTER TABLE System_Device_Reader ADD ReaderFuncType nvarchar(1)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' Rows whose ReaderFuncType is NULL or '' become 'A'. Any other value is kept.
                strQuery = "UPDATE System_Device_Reader"
                strQuery = strQuery & " SET ReaderFuncType = N'A'"
                strQuery = strQuery & " WHERE ReaderFuncType IS NULL OR ReaderFuncType = ''"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' The composite key allows one row per SystemWorkID, DeviceID and ReaderID.
                strQuery = "CREATE TABLE Meal_Management_Reader("
                ' The three key columns are NOT NULL because every column of a primary key must
                ' be. SQL Server rejects a nullable column in a PRIMARY KEY constraint.
                strQuery = strQuery & "[SystemWorkID] [nvarchar](3) NOT NULL,"
                strQuery = strQuery & "[DeviceID] [nvarchar](3) NOT NULL,"
                ' ReaderID is two characters here, while the anti-passback and arm/disarm tables
                ' above give their ReaderID three.
                strQuery = strQuery & "[ReaderID] [nvarchar](2) NOT NULL,"
                strQuery = strQuery & "[MealType] [nvarchar](2) NULL,"
                strQuery = strQuery & "[MealTypeName] [nvarchar](255) NULL,"
                strQuery = strQuery & "CONSTRAINT [PK_Meal_Management_Reader] PRIMARY KEY CLUSTERED"
                strQuery = strQuery & "("
                strQuery = strQuery & "[SystemWorkID] ASC,"
                strQuery = strQuery & "[DeviceID] ASC,"
                strQuery = strQuery & "[ReaderID] ASC"
                strQuery = strQuery & ")WITH (PAD_INDEX  = OFF, STATISTICS_NORECOMPUTE  = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS  = ON, ALLOW_PAGE_LOCKS  = ON) ON [PRIMARY]"
                strQuery = strQuery & ") ON [PRIMARY]"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' LogSystemWorkID is added as nullable text. Log_Device_Normal_View in the 11500
                ' block is created with the same column as its last one.
                strQuery = "ALTER TABLE Log_Device_Normal ADD LogSystemWorkID nvarchar(3)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' Same three-part key as the other reader tables: one fingerprint setting per
                ' reader.
                strQuery = "CREATE TABLE System_Device_Reader_Fingerprint("
                strQuery = strQuery & "[SystemWorkID] [nvarchar](3) NOT NULL,"
                strQuery = strQuery & "[DeviceID] [nvarchar](3) NOT NULL,"
                strQuery = strQuery & "[ReaderID] [nvarchar](2) NOT NULL,"
                strQuery = strQuery & "[ReaderEnable] [bit] NULL,"
                strQuery = strQuery & "[ReaderName] [nvarchar](50) NULL,"
                strQuery = strQuery & "[FingerprintModel] [nvarchar](20) NULL,"
                ' FingerprintDeviceID starts at three characters. On a new database it goes from 3
                ' to 20 in the 11500 block and to 9 in the 20300 block, all within a single call.
                strQuery = strQuery & "[FingerprintDeviceID] [nvarchar](3) NULL,"
                ' Fifteen characters fit any dotted IPv4 text: four groups of up to three digits
                ' plus three dots, 4 x 3 + 3 = 15.
                strQuery = strQuery & "[FingerprintIP] [nvarchar](15) NULL,"
                ' Five characters fit any TCP port number, the largest being 65535.
                strQuery = strQuery & "[FingerprintPort] [nvarchar](5) NULL,"
                strQuery = strQuery & "[LastUpdateDateTime] [datetime] NULL,"
                strQuery = strQuery & "[LastUpdateLoginID] [nvarchar](20) NULL,"
                strQuery = strQuery & "[LastUpdateIP] [nvarchar](20) NULL,"
                strQuery = strQuery & "CONSTRAINT [PK_System_Device_Reader_Fingerprint] PRIMARY KEY CLUSTERED"
                strQuery = strQuery & "("
                strQuery = strQuery & "[SystemWorkID] ASC,"
                strQuery = strQuery & "[DeviceID] ASC,"
                strQuery = strQuery & "[ReaderID] ASC"
                strQuery = strQuery & ")WITH (PAD_INDEX  = OFF, STATISTICS_NORECOMPUTE  = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS  = ON, ALLOW_PAGE_LOCKS  = ON) ON [PRIMARY]"
                strQuery = strQuery & ") ON [PRIMARY]"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try


                ' The TSG table has two template slots, each with a bit use flag and an ntext
                ' template, plus an ntext memo. IDX alone is the key.
                strQuery = "CREATE TABLE Data_Person_Fingerprint_TSG("
                strQuery = strQuery & "[IDX] [bigint] IDENTITY(1,1) NOT NULL,"
                strQuery = strQuery & "[PersonID] [nvarchar](30) NULL,"
                ' IDIndex is a single character, the same width that
                ' Data_Person_Cardholder_Indi_AccessRight gives its IDIndex.
                strQuery = strQuery & "[IDIndex] [nvarchar](1) NULL,"
                strQuery = strQuery & "[IDRF] [nvarchar](50) NULL,"
                ' EnrollNo is a bigint with no uniqueness constraint, so two rows may carry the
                ' same number.
                strQuery = strQuery & "[EnrollNo] [bigint] NULL,"
                strQuery = strQuery & "[FingerprintUse1] [bit] NULL,"
                strQuery = strQuery & "[FingerTemplate1] [ntext] NULL,"
                strQuery = strQuery & "[FingerprintUse2] [bit] NULL,"
                strQuery = strQuery & "[FingerTemplate2] [ntext] NULL,"
                strQuery = strQuery & "[FingerMemo] [ntext] NULL,"
                strQuery = strQuery & "[LastUpdateDateTime] [datetime] NULL,"
                strQuery = strQuery & "[LastUpdateLoginID] [nvarchar](20) NULL,"
                strQuery = strQuery & "[LastUpdateIP] [nvarchar](20) NULL,"
                ' The constraint name leaves out the table's _TSG suffix. Constraint names are
                ' schema-wide, so no other table's key may use this name.
                strQuery = strQuery & "CONSTRAINT [PK_Data_Person_Fingerprint] PRIMARY KEY CLUSTERED "
                strQuery = strQuery & "("
                strQuery = strQuery & "[IDX] ASC"
                strQuery = strQuery & ")WITH (PAD_INDEX  = OFF, STATISTICS_NORECOMPUTE  = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS  = ON, ALLOW_PAGE_LOCKS  = ON) ON [PRIMARY]"
                ' TEXTIMAGE_ON is valid because of the ntext template and memo columns.
                strQuery = strQuery & ") ON [PRIMARY] TEXTIMAGE_ON [PRIMARY]"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' ExceptionWorkID is the key but not an identity. Each insert must supply a value
                ' that is not already in use, or it fails as a duplicate.
                strQuery = "CREATE TABLE Time_ExceptionCode ("
                strQuery = strQuery & "[ExceptionWorkID] [bigint] NOT NULL,"
                strQuery = strQuery & "[ExceptionCodeName] [nvarchar](50) NULL,"
                strQuery = strQuery & "[LastUpdateDateTime] [datetime] NULL,"
                strQuery = strQuery & "[LastUpdateLoginID] [nvarchar](20) NULL,"
                strQuery = strQuery & "[LastUpdateIP] [nvarchar](20) NULL,"
                strQuery = strQuery & "CONSTRAINT [PK_Time_ExceptionCode] PRIMARY KEY CLUSTERED"
                strQuery = strQuery & "("
                strQuery = strQuery & "[ExceptionWorkID] ASC"
                strQuery = strQuery & ")WITH (PAD_INDEX  = OFF, STATISTICS_NORECOMPUTE  = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS  = ON, ALLOW_PAGE_LOCKS  = ON) ON [PRIMARY]"
                strQuery = strQuery & ") ON [PRIMARY]"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' PersonLastName, CompanyName, DepartmentName and TitleName are stored as text in
                ' each row. No foreign key ties them, or PersonID, to another table.
                strQuery = "CREATE TABLE Time_ExceptionWork ("
                strQuery = strQuery & "[IDX] [bigint] IDENTITY(1,1) NOT NULL,"
                strQuery = strQuery & "[ExceptionID] [bigint] NOT NULL,"
                strQuery = strQuery & "[ExceptionName] [nvarchar](50) NULL,"
                strQuery = strQuery & "[PersonID] [nvarchar](30) NULL,"
                strQuery = strQuery & "[PersonLastName] [nvarchar](50) NULL,"
                strQuery = strQuery & "[CompanyName] [nvarchar](50) NULL,"
                strQuery = strQuery & "[DepartmentName] [nvarchar](50) NULL,"
                strQuery = strQuery & "[TitleName] [nvarchar](50) NULL,"
                ' The start and end dates are ten-character text, not date columns, so range
                ' checks on them compare strings. Text in yyyy-MM-dd form sorts in the same order
                ' as the dates it holds.
                strQuery = strQuery & "[ExceptionStartDate] [nvarchar](10) NULL,"
                strQuery = strQuery & "[ExceptionEndDate] [nvarchar](10) NULL,"
                ' ExceptionWorkID and ExceptionCodeName repeat the two columns of
                ' Time_ExceptionCode, with no foreign key to that table.
                strQuery = strQuery & "[ExceptionWorkID] [bigint] NULL,"
                strQuery = strQuery & "[ExceptionCodeName] [nvarchar](50) NULL,"
                strQuery = strQuery & "[LastUpdateDateTime] [datetime] NULL,"
                strQuery = strQuery & "[LastUpdateLoginID] [nvarchar](20) NULL,"
                strQuery = strQuery & "[LastUpdateIP] [nvarchar](20) NULL,"
                ' IDX is an identity and is unique on its own. Adding ExceptionID to the key does
                ' not allow two rows to share an IDX.
                strQuery = strQuery & "CONSTRAINT [PK_Time_ExceptionWork] PRIMARY KEY CLUSTERED"
                strQuery = strQuery & "("
                strQuery = strQuery & "[IDX] ASC,"
                strQuery = strQuery & "[ExceptionID] ASC"
                strQuery = strQuery & ")WITH (PAD_INDEX  = OFF, STATISTICS_NORECOMPUTE  = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS  = ON, ALLOW_PAGE_LOCKS  = ON) ON [PRIMARY]"
                strQuery = strQuery & ") ON [PRIMARY]"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' TimeWorkSchID has no foreign key, so nothing at the database level ties a row
                ' here to a Time_WorkSch row.
                strQuery = "CREATE TABLE Time_PersonWorkSch ("
                strQuery = strQuery & "[IDX] [bigint] IDENTITY(1,1) NOT NULL,"
                strQuery = strQuery & "[TimeWorkSchID] [bigint] NULL,"
                strQuery = strQuery & "[PersonID] [nvarchar](30) NULL,"
                strQuery = strQuery & "[PersonLastName] [nvarchar](50) NULL,"
                strQuery = strQuery & "[CompanyName] [nvarchar](50) NULL,"
                strQuery = strQuery & "[DepartmentName] [nvarchar](50) NULL,"
                strQuery = strQuery & "[TitleName] [nvarchar](50) NULL,"
                strQuery = strQuery & "[LastUpdateDateTime] [datetime] NULL,"
                strQuery = strQuery & "[LastUpdateLoginID] [nvarchar](20) NULL,"
                strQuery = strQuery & "[LastUpdateIP] [nvarchar](20) NULL,"
                strQuery = strQuery & "CONSTRAINT [PK_Time_PersonWorkSch] PRIMARY KEY CLUSTERED"
                strQuery = strQuery & "("
                strQuery = strQuery & "[IDX] ASC"
                strQuery = strQuery & ")WITH (PAD_INDEX  = OFF, STATISTICS_NORECOMPUTE  = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS  = ON, ALLOW_PAGE_LOCKS  = ON) ON [PRIMARY]"
                strQuery = strQuery & ") ON [PRIMARY]"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' TimeRuleID is supplied by the caller, because this table has no identity column.
                strQuery = "CREATE TABLE Time_TimeRule ("
                strQuery = strQuery & "[TimeRuleID] [bigint] NOT NULL,"
                strQuery = strQuery & "[TimeRuleName] [nvarchar](50) NULL,"
                strQuery = strQuery & "[TimeRuleType] [bit] NULL,"
                ' The in, out, work and overtime times are five-character text, the length of an
                ' HH:mm value.
                strQuery = strQuery & "[TimeRuleInStartTime] [nvarchar](5) NULL,"
                strQuery = strQuery & "[TimeRuleInEndTime] [nvarchar](5) NULL,"
                strQuery = strQuery & "[TimeRuleOutStartTime] [nvarchar](5) NULL,"
                strQuery = strQuery & "[TimeRuleOutEndTime] [nvarchar](5) NULL,"
                strQuery = strQuery & "[TimeRuleBasicWorkTime] [nvarchar](5) NULL,"
                strQuery = strQuery & "[TimeRuleMinWorkTime] [nvarchar](5) NULL,"
                strQuery = strQuery & "[TimeRuleOneDayTime] [nvarchar](5) NULL,"
                strQuery = strQuery & "[TimeRuleOverStartTime] [nvarchar](5) NULL,"
                strQuery = strQuery & "[TimeRuleOverEndTime] [nvarchar](5) NULL,"
                strQuery = strQuery & "[TimeRuleOverMinTime] [nvarchar](5) NULL,"
                ' TimeRuleInOutException is a bit. The five start/end pairs after it allow up to
                ' five exception periods per rule.
                strQuery = strQuery & "[TimeRuleInOutException] [bit] NULL,"
                strQuery = strQuery & "[TimeRuleWorkExceptionStartTime1] [nvarchar](5) NULL,"
                strQuery = strQuery & "[TimeRuleWorkExceptionEndTime1] [nvarchar](5) NULL,"
                strQuery = strQuery & "[TimeRuleWorkExceptionStartTime2] [nvarchar](5) NULL,"
                strQuery = strQuery & "[TimeRuleWorkExceptionEndTime2] [nvarchar](5) NULL,"
                strQuery = strQuery & "[TimeRuleWorkExceptionStartTime3] [nvarchar](5) NULL,"
                strQuery = strQuery & "[TimeRuleWorkExceptionEndTime3] [nvarchar](5) NULL,"
                strQuery = strQuery & "[TimeRuleWorkExceptionStartTime4] [nvarchar](5) NULL,"
                strQuery = strQuery & "[TimeRuleWorkExceptionEndTime4] [nvarchar](5) NULL,"
                strQuery = strQuery & "[TimeRuleWorkExceptionStartTime5] [nvarchar](5) NULL,"
                strQuery = strQuery & "[TimeRuleWorkExceptionEndTime5] [nvarchar](5) NULL,"
                strQuery = strQuery & "[LastUpdateDateTime] [datetime] NULL,"
                strQuery = strQuery & "[LastUpdateLoginID] [nvarchar](20) NULL,"
                strQuery = strQuery & "[LastUpdateIP] [nvarchar](20) NULL,"
                ' The key is named PK_Table_1. Constraint names must be unique within a schema, so
                ' no other table can take that name.
                strQuery = strQuery & "CONSTRAINT [PK_Table_1] PRIMARY KEY CLUSTERED"
                strQuery = strQuery & "("
                strQuery = strQuery & "[TimeRuleID] ASC"
                strQuery = strQuery & ")WITH (PAD_INDEX  = OFF, STATISTICS_NORECOMPUTE  = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS  = ON, ALLOW_PAGE_LOCKS  = ON) ON [PRIMARY]"
                strQuery = strQuery & ") ON [PRIMARY]"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' WorkingDate and PersonID are NOT NULL because both form the primary key declared
                ' below.
                strQuery = "CREATE TABLE Time_WorkDayResult ("
                strQuery = strQuery & "[WorkingDate] [nvarchar](10) NOT NULL,"
                strQuery = strQuery & "[PersonID] [nvarchar](30) NOT NULL,"
                strQuery = strQuery & "[WorkPersonName] [nvarchar](50) NULL,"
                strQuery = strQuery & "[WorkCompanyName] [nvarchar](50) NULL,"
                strQuery = strQuery & "[WorkDepartmentName] [nvarchar](50) NULL,"
                strQuery = strQuery & "[WorkTitleName] [nvarchar](50) NULL,"
                ' WorkInDateTime and WorkOutDateTime are 30-character text rather than datetime,
                ' so the writing code decides their format.
                strQuery = strQuery & "[WorkInDateTime] [nvarchar](30) NULL,"
                strQuery = strQuery & "[WorkOutDateTime] [nvarchar](30) NULL,"
                ' The eight-character time columns fit an HH:mm:ss value.
                strQuery = strQuery & "[WorkEarlyTime] [nvarchar](8) NULL,"
                strQuery = strQuery & "[WorkLateTime] [nvarchar](8) NULL,"
                strQuery = strQuery & "[WorkEarlyLeaveTime] [nvarchar](8) NULL,"
                strQuery = strQuery & "[WorkLateLeaveTime] [nvarchar](8) NULL,"
                strQuery = strQuery & "[WorkOverTime] [nvarchar](8) NULL,"
                strQuery = strQuery & "[WorkExceptionTime] [nvarchar](8) NULL,"
                strQuery = strQuery & "[WorkTotalTime] [nvarchar](8) NULL,"
                ' WorkResult and the six WorkResult* columns after it are free text of up to 50
                ' characters. Later in this block WorkResultLate and WorkingDateString are added
                ' to this table.
                strQuery = strQuery & "[WorkResult] [nvarchar](50) NULL,"
                strQuery = strQuery & "[WorkResultEarlyIn] [nvarchar](50) NULL,"
                strQuery = strQuery & "[WorkResultEarlyOut] [nvarchar](50) NULL,"
                strQuery = strQuery & "[WorkResultNormalOut] [nvarchar](50) NULL,"
                strQuery = strQuery & "[WorkResultLateOut] [nvarchar](50) NULL,"
                strQuery = strQuery & "[WorkResultDayWorkOK] [nvarchar](50) NULL,"
                strQuery = strQuery & "[WorkResultNightWorkOK] [nvarchar](50) NULL,"
                strQuery = strQuery & "[LastUpdateDateTime] [datetime] NULL,"
                strQuery = strQuery & "[LastUpdateLoginID] [nvarchar](20) NULL,"
                strQuery = strQuery & "[LastUpdateIP] [nvarchar](20) NULL,"
                ' The key allows one result row per person per working date. Writing the same pair
                ' twice fails.
                strQuery = strQuery & "CONSTRAINT [PK_Time_WorkDayResult] PRIMARY KEY CLUSTERED"
                strQuery = strQuery & "("
                strQuery = strQuery & "[PersonID] ASC,"
                strQuery = strQuery & "[WorkingDate] ASC"
                strQuery = strQuery & ")WITH (PAD_INDEX  = OFF, STATISTICS_NORECOMPUTE  = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS  = ON, ALLOW_PAGE_LOCKS  = ON) ON [PRIMARY]"
                strQuery = strQuery & ") ON [PRIMARY]"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' Only the identity IDX is the key, so several rows can share a TimeWorkOffID.
                strQuery = "CREATE TABLE Time_WorkOffDay ("
                strQuery = strQuery & "[IDX] [bigint] IDENTITY(1,1) NOT NULL,"
                strQuery = strQuery & "[TimeWorkOffID] [bigint] NULL,"
                strQuery = strQuery & "[TimeWorkOffName] [nvarchar](50) NULL,"
                strQuery = strQuery & "[TimeWorkOffDate] [nvarchar](10) NULL,"
                strQuery = strQuery & "[TimeWorkOffDateName] [nvarchar](50) NULL,"
                strQuery = strQuery & "[LastUpdateDateTime] [datetime] NULL,"
                strQuery = strQuery & "[LastUpdateLoginID] [nvarchar](20) NULL,"
                strQuery = strQuery & "[LastUpdateIP] [nvarchar](20) NULL,"
                strQuery = strQuery & "CONSTRAINT [PK_Time_WorkOffDay] PRIMARY KEY CLUSTERED"
                strQuery = strQuery & "("
                strQuery = strQuery & "[IDX] ASC"
                strQuery = strQuery & ")WITH (PAD_INDEX  = OFF, STATISTICS_NORECOMPUTE  = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS  = ON, ALLOW_PAGE_LOCKS  = ON) ON [PRIMARY]"
                strQuery = strQuery & ") ON [PRIMARY]"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' TimeWorkSchID is the key and is supplied by the caller, because there is no
                ' identity column.
                strQuery = "CREATE TABLE Time_WorkSch ("
                strQuery = strQuery & "[TimeWorkSchID] [bigint] NOT NULL,"
                strQuery = strQuery & "[TimeWorkSchName] [nvarchar](50) NULL,"
                ' There is one TimeRule ID per weekday plus a holiday slot, eight in all. None of
                ' them has a foreign key to Time_TimeRule.
                strQuery = strQuery & "[TimeRuleIDofMon] [bigint] NULL,"
                strQuery = strQuery & "[TimeRuleIDofTue] [bigint] NULL,"
                strQuery = strQuery & "[TimeRuleIDofWed] [bigint] NULL,"
                strQuery = strQuery & "[TimeRuleIDofThr] [bigint] NULL,"
                strQuery = strQuery & "[TimeRuleIDofFri] [bigint] NULL,"
                strQuery = strQuery & "[TimeRuleIDofSat] [bigint] NULL,"
                strQuery = strQuery & "[TimeRuleIDofSun] [bigint] NULL,"
                strQuery = strQuery & "[TimeRuleIDofHol] [bigint] NULL,"
                ' TimeWorkOffID has the same name as the Time_WorkOffDay column, but no constraint
                ' links the two.
                strQuery = strQuery & "[TimeWorkOffID] [bigint] NULL,"
                strQuery = strQuery & "[LastUpdateDateTime] [datetime] NULL,"
                strQuery = strQuery & "[LastUpdateLoginID] [nvarchar](20) NULL,"
                strQuery = strQuery & "[LastUpdateIP] [nvarchar](20) NULL,"
                strQuery = strQuery & "CONSTRAINT [PK_Time_WorkSch] PRIMARY KEY CLUSTERED"
                strQuery = strQuery & "("
                strQuery = strQuery & "[TimeWorkSchID] ASC"
                strQuery = strQuery & ")WITH (PAD_INDEX  = OFF, STATISTICS_NORECOMPUTE  = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS  = ON, ALLOW_PAGE_LOCKS  = ON) ON [PRIMARY]"
                strQuery = strQuery & ") ON [PRIMARY]"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                'Device Binary Input Notification
                strQuery = "ALTER TABLE System_Device_Reader ADD ReaderNotification nvarchar(1)"
                ' ReaderNotification gets no backfill, so existing readers keep NULL until the
                ' application writes a value.
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' As with readers, the input notification column is nullable and is not
                ' backfilled.
                strQuery = "ALTER TABLE System_Device_Input ADD InputNotification nvarchar(1)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                'App_EventOption
                strQuery = "CREATE TABLE App_EventOption("
                ' EvtType and EvtStatus are smallint and NOT NULL, as the composite key below
                ' requires.
                strQuery = strQuery & "[EvtType] [smallint] NOT NULL,"
                strQuery = strQuery & "[EvtStatus] [smallint] NOT NULL,"
                ' Each of the four bit columns is seeded with 1 for every row by the loops below.
                strQuery = strQuery & "[EvtMonitoring] [bit] NULL,"
                strQuery = strQuery & "[EvtSave] [bit] NULL,"
                strQuery = strQuery & "[EvtNoti] [bit] NULL,"
                strQuery = strQuery & "[EvtSound] [bit] NULL,"
                ' EvtSoundType receives the one-letter N or A from the seed loops, in a column
                ' that allows up to 50 characters.
                strQuery = strQuery & "[EvtSoundType] [nvarchar](50) NULL,"
                strQuery = strQuery & "CONSTRAINT [PK_App_EventOption] PRIMARY KEY CLUSTERED"
                strQuery = strQuery & "("
                strQuery = strQuery & "[EvtType] ASC, [EvtStatus] ASC"
                strQuery = strQuery & ")WITH (PAD_INDEX  = OFF, STATISTICS_NORECOMPUTE  = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS  = ON, ALLOW_PAGE_LOCKS  = ON) ON [PRIMARY]"
                strQuery = strQuery & ") ON [PRIMARY]"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' The key on (EvtType, EvtStatus) makes each seed insert fail on a rerun, so rows
                ' already present, including edited ones, are not overwritten. Seeds: type 0
                ' statuses 0 to 6 with sound type 'N', and 7 to 42 and 48 to 49 with 'A'. Type 1
                ' gets statuses 0 to 7, and type 3 gets 0 to 2 and 70. That is 57 rows in all;
                ' type 0 statuses 43 to 47 get no row.
                For intIndex As Integer = 0 To 6
                    ' First seed loop: seven rows of type 0, statuses 0 through 6.
                    strQuery = "INSERT INTO App_EventOption"
                    strQuery = strQuery & " (EvtType, EvtStatus, EvtMonitoring, EvtSave, EvtNoti, EvtSound, EvtSoundType)"
                    strQuery = strQuery & " VALUES("
                    ' The numbers are sent as N'...' text. SQL Server converts them implicitly to
                    ' smallint and to bit, where '1' becomes 1.
                    strQuery = strQuery & " N'0', N'" & intIndex & "', N'1', N'1', N'1', N'1', N'N')"
                    ' Each row has its own Try, so a duplicate-key failure skips only that status
                    ' and the loop goes on with the next one.
                    Try
                        oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                        oCmd.ExecuteNonQuery()
                    Catch
                    End Try
                Next

                ' Thirty-six rows of type 0: 42 - 7 + 1 = 36.
                For intIndex As Integer = 7 To 42
                    strQuery = "INSERT INTO App_EventOption"
                    strQuery = strQuery & " (EvtType, EvtStatus, EvtMonitoring, EvtSave, EvtNoti, EvtSound, EvtSoundType)"
                    strQuery = strQuery & " VALUES("
                    strQuery = strQuery & " N'0', N'" & intIndex & "', N'1', N'1', N'1', N'1', N'A')"
                    Try
                        oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                        oCmd.ExecuteNonQuery()
                    Catch
                    End Try
                Next

                ' Two rows of type 0, statuses 48 and 49.
                For intIndex As Integer = 48 To 49
                    strQuery = "INSERT INTO App_EventOption"
                    strQuery = strQuery & " (EvtType, EvtStatus, EvtMonitoring, EvtSave, EvtNoti, EvtSound, EvtSoundType)"
                    strQuery = strQuery & " VALUES("
                    strQuery = strQuery & " N'0', N'" & intIndex & "', N'1', N'1', N'1', N'1', N'A')"
                    Try
                        oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                        oCmd.ExecuteNonQuery()
                    Catch
                    End Try
                Next

                ' Eight rows of type 1, statuses 0 through 7, all with sound type 'A'.
                For intIndex As Integer = 0 To 7
                    strQuery = "INSERT INTO App_EventOption"
                    strQuery = strQuery & " (EvtType, EvtStatus, EvtMonitoring, EvtSave, EvtNoti, EvtSound, EvtSoundType)"
                    strQuery = strQuery & " VALUES("
                    strQuery = strQuery & " N'1', N'" & intIndex & "', N'1', N'1', N'1', N'1', N'A')"
                    Try
                        oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                        oCmd.ExecuteNonQuery()
                    Catch
                    End Try
                Next

                ' Three rows of type 3, statuses 0 through 2.
                For intIndex As Integer = 0 To 2
                    strQuery = "INSERT INTO App_EventOption"
                    strQuery = strQuery & " (EvtType, EvtStatus, EvtMonitoring, EvtSave, EvtNoti, EvtSound, EvtSoundType)"
                    strQuery = strQuery & " VALUES("
                    strQuery = strQuery & " N'3', N'" & intIndex & "', N'1', N'1', N'1', N'1', N'A')"
                    Try
                        oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                        oCmd.ExecuteNonQuery()
                    Catch
                    End Try
                Next

                ' The range holds a single value, so the loop body runs once, with intIndex 70.
                For intIndex As Integer = 70 To 70
                    strQuery = "INSERT INTO App_EventOption"
                    strQuery = strQuery & " (EvtType, EvtStatus, EvtMonitoring, EvtSave, EvtNoti, EvtSound, EvtSoundType)"
                    strQuery = strQuery & " VALUES("
                    strQuery = strQuery & " N'3', N'" & intIndex & "', N'1', N'1', N'1', N'1', N'A')"
                    Try
                        oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                        oCmd.ExecuteNonQuery()
                    Catch
                    End Try
                Next

                ' One iris setting per SystemWorkID, DeviceID and ReaderID.
                strQuery = "CREATE TABLE System_Device_Reader_Iris("
                ' The three key columns are NOT NULL, matching the key of the fingerprint reader
                ' table.
                strQuery = strQuery & "[SystemWorkID] [nvarchar](3) NOT NULL,"
                strQuery = strQuery & "[DeviceID] [nvarchar](3) NOT NULL,"
                strQuery = strQuery & "[ReaderID] [nvarchar](2) NOT NULL,"
                strQuery = strQuery & "[ReaderEnable] [bit] NULL,"
                strQuery = strQuery & "[ReaderName] [nvarchar](50) NULL,"
                strQuery = strQuery & "[IrisModel] [nvarchar](20) NULL,"
                ' IrisIP has the same 15-character width as FingerprintIP.
                strQuery = strQuery & "[IrisIP] [nvarchar](15) NULL,"
                strQuery = strQuery & "[IrisSecurityID] [nvarchar](16) NULL,"
                strQuery = strQuery & "[IrisUserID] [nvarchar](8) NULL,"
                strQuery = strQuery & "[IrisPassword] [nvarchar](16) NULL,"
                strQuery = strQuery & "[LastUpdateDateTime] [datetime] NULL,"
                strQuery = strQuery & "[LastUpdateLoginID] [nvarchar](20) NULL,"
                strQuery = strQuery & "[LastUpdateIP] [nvarchar](20) NULL,"
                strQuery = strQuery & "CONSTRAINT [PK_System_Device_Reader_Iris] PRIMARY KEY CLUSTERED"
                strQuery = strQuery & "("
                strQuery = strQuery & "[SystemWorkID] ASC,"
                strQuery = strQuery & "[DeviceID] ASC,"
                strQuery = strQuery & "[ReaderID] ASC"
                strQuery = strQuery & ")WITH (PAD_INDEX  = OFF, STATISTICS_NORECOMPUTE  = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS  = ON, ALLOW_PAGE_LOCKS  = ON) ON [PRIMARY]"
                strQuery = strQuery & ") ON [PRIMARY]"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try


                ' The key allows one iris record per PersonID and IDRF pair. Both columns are NOT
                ' NULL.
                strQuery = "CREATE TABLE Data_Person_Iris("
                ' PersonID is NOT NULL as a key column. IDRF is 20 characters here, while the
                ' fingerprint tables give their IDRF 50.
                strQuery = strQuery & "[PersonID] [nvarchar](30) NOT NULL,"
                strQuery = strQuery & "[IDRF] [nvarchar](20)  NOT NULL,"
                strQuery = strQuery & "[IrisUse] [nvarchar](1) NULL,"
                ' IrisWhichEye and IrisEnrollType are nchar(1), exactly one character each. An
                ' empty string is stored as a single space.
                strQuery = strQuery & "[IrisWhichEye] [nchar](1) NULL,"
                strQuery = strQuery & "[IrisEnrollType] [nchar](1) NULL,"
                strQuery = strQuery & "[IrisRightEyePer] [int] NULL,"
                strQuery = strQuery & "[IrisLeftEyePer] [int] NULL,"
                ' Each eye has an image column, an int percentage column and an nvarchar(max) code
                ' column.
                strQuery = strQuery & "[IrisRightEyeImg] [image] NULL,"
                strQuery = strQuery & "[IrisLeftEyeImg] [image] NULL,"
                strQuery = strQuery & "[IrisRightEyeCode] [nvarchar](max) NULL,"
                strQuery = strQuery & "[IrisLeftEyeCode] [nvarchar](max) NULL,"
                ' The constraint name ends in an underscore. A later DROP CONSTRAINT would have to
                ' use exactly that name.
                strQuery = strQuery & "CONSTRAINT [PK_Data_Person_Iris_] PRIMARY KEY CLUSTERED "
                strQuery = strQuery & "("
                strQuery = strQuery & "[PersonID] ASC,"
                strQuery = strQuery & "[IDRF] ASC"
                strQuery = strQuery & ")WITH (PAD_INDEX  = OFF, STATISTICS_NORECOMPUTE  = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS  = ON, ALLOW_PAGE_LOCKS  = ON) ON [PRIMARY]"
                strQuery = strQuery & ") ON [PRIMARY] TEXTIMAGE_ON [PRIMARY]"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' Unlike Data_Person_Fingerprint_TSG, this table has one template column shared by
                ' both fingers, with an int checksum beside each use flag.
                strQuery = "CREATE TABLE Data_Person_Fingerprint_BS("
                strQuery = strQuery & "[IDX] [bigint] IDENTITY(1,1) NOT NULL,"
                strQuery = strQuery & "[PersonID] [nvarchar](30) NULL,"
                strQuery = strQuery & "[IDRF] [nvarchar](50) NULL,"
                strQuery = strQuery & "[EnrollNo] [bigint] NULL,"
                strQuery = strQuery & "[Password] [nvarchar](12) NULL,"
                strQuery = strQuery & "[FingerprintUse1] [bit] NULL,"
                strQuery = strQuery & "[FingerprintTemplateCheckSum1] [int] NULL,"
                strQuery = strQuery & "[FingerprintUse2] [bit] NULL,"
                strQuery = strQuery & "[FingerprintTemplateCheckSum2] [int] NULL,"
                strQuery = strQuery & "[FingerprintTemplate] [ntext] NULL,"
                strQuery = strQuery & "[FingerMemo] [ntext] NULL,"
                strQuery = strQuery & "[LastUpdateDateTime] [datetime] NULL,"
                strQuery = strQuery & "[LastUpdateLoginID] [nvarchar](20) NULL,"
                strQuery = strQuery & "[LastUpdateIP] [nvarchar](20) NULL,"
                strQuery = strQuery & "CONSTRAINT [PK_Data_Person_Fingerprint_BS] PRIMARY KEY CLUSTERED "
                strQuery = strQuery & "("
                strQuery = strQuery & "[IDX] ASC"
                strQuery = strQuery & ")WITH (PAD_INDEX  = OFF, STATISTICS_NORECOMPUTE  = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS  = ON, ALLOW_PAGE_LOCKS  = ON) ON [PRIMARY]"
                strQuery = strQuery & ") ON [PRIMARY] TEXTIMAGE_ON [PRIMARY]"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' MealTypeName is already part of the CREATE above, so on a table created there
                ' this ADD fails and is ignored. It only adds the column to a table that existed
                ' without it.
                strQuery = "ALTER TABLE Meal_Management_Reader ADD MealTypeName nvarchar(255)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' IndiAccessRightUse is a nullable one-character flag with no backfill.
                strQuery = "ALTER TABLE Data_Person_Cardholder ADD IndiAccessRightUse nvarchar(1)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' The key covers all seven identifying columns, so each combination of person,
                ' index, device, door, reader and schedule is stored once. AccessRightIDX is an
                ' identity outside the key.
                strQuery = "CREATE TABLE Data_Person_Cardholder_Indi_AccessRight("
                ' AccessRightIDX is NOT NULL because it is an identity, even though it sits
                ' outside the key.
                strQuery = strQuery & "[AccessRightIDX] [bigint] IDENTITY(1,1) NOT NULL,"
                ' Every key column is NOT NULL, as SQL Server requires for a primary key.
                strQuery = strQuery & "[PersonID] [nvarchar](30) NOT NULL,"
                strQuery = strQuery & "[IDIndex] [nvarchar](1) NOT NULL,"
                strQuery = strQuery & "[SystemWorkID] [nvarchar](3) NOT NULL,"
                strQuery = strQuery & "[DeviceID] [nvarchar](3) NOT NULL,"
                strQuery = strQuery & "[DoorID] [nvarchar](3) NOT NULL,"
                strQuery = strQuery & "[ReaderID] [nvarchar](2) NOT NULL,"
                ' TimescheduleID is three characters and is the last of the seven key columns.
                strQuery = strQuery & "[TimescheduleID] [nvarchar](3) NOT NULL,"
                strQuery = strQuery & "[LastUpdateDateTime] [datetime] NULL,"
                strQuery = strQuery & "[LastUpdateLoginID] [nvarchar](20) NULL,"
                strQuery = strQuery & "[LastUpdateIP] [nvarchar](20) NULL,"
                strQuery = strQuery & "CONSTRAINT [PK_Data_Person_Cardholder_Indi_AccessRight] PRIMARY KEY CLUSTERED "
                strQuery = strQuery & "("
                strQuery = strQuery & "[PersonID] ASC,"
                strQuery = strQuery & "[IDIndex] ASC,"
                strQuery = strQuery & "[SystemWorkID] ASC,"
                strQuery = strQuery & "[DeviceID] ASC,"
                strQuery = strQuery & "[DoorID] ASC,"
                strQuery = strQuery & "[ReaderID] ASC,"
                strQuery = strQuery & "[TimescheduleID] ASC"
                strQuery = strQuery & ")WITH (PAD_INDEX  = OFF, STATISTICS_NORECOMPUTE  = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS  = ON, ALLOW_PAGE_LOCKS  = ON) ON [PRIMARY]"
                strQuery = strQuery & ") ON [PRIMARY]"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' This table has no primary key, so nothing stops two rows for the same UserID.
                strQuery = "CREATE TABLE Security_User_Auth_AreaFloor("
                strQuery = strQuery & "[IDX] [bigint] IDENTITY(1,1) NOT NULL,"
                strQuery = strQuery & "[UserID] [nvarchar](20) NULL,"
                ' Auth_AreaFloor is nvarchar(max). That column is what makes TEXTIMAGE_ON valid on
                ' this CREATE.
                strQuery = strQuery & "[Auth_AreaFloor] [nvarchar](max) NULL"
                strQuery = strQuery & ") ON [PRIMARY] TEXTIMAGE_ON [PRIMARY]"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' DROP TABLE removes the table and all its rows. On a database without the table
                ' it fails and is ignored.
                strQuery = "DROP TABLE Log_Comm"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' The two validity flags are added in separate commands. If only one ADD succeeds,
                ' one flag can exist without the other.
                strQuery = "ALTER TABLE Data_Person_Cardholder ADD IDValidDateStartEnable nvarchar(1)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                strQuery = "ALTER TABLE Data_Person_Cardholder ADD IDValidDateEndEnable nvarchar(1)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' Meal_Management_Reader, created earlier in this block, is dropped here with its
                ' rows. After the block only Meal_Management_Info below remains, and it declares
                ' no primary key.
                strQuery = "DROP TABLE Meal_Management_Reader"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' Meal_Management_Info keeps the reader key columns and the meal fields from
                ' Meal_Management_Reader and adds a price and a time window.
                strQuery = "CREATE TABLE Meal_Management_Info("
                strQuery = strQuery & "[SystemWorkID] [nvarchar](3) NOT NULL,"
                strQuery = strQuery & "[DeviceID] [nvarchar](3) NOT NULL,"
                strQuery = strQuery & "[ReaderID] [nvarchar](2) NOT NULL,"
                strQuery = strQuery & "[MealType] [nvarchar](2) NULL,"
                strQuery = strQuery & "[MealTypeName] [nvarchar](255) NULL,"
                ' UnitPrice, StartTime and EndTime are NOT NULL and have no defaults, so every
                ' insert must supply all three.
                strQuery = strQuery & "[UnitPrice] [int] NOT NULL,"
                ' StartTime and EndTime are eight-character text, enough for an HH:mm:ss value.
                strQuery = strQuery & "[StartTime] [nvarchar](8) NOT NULL,"
                strQuery = strQuery & "[EndTime] [nvarchar](8) NOT NULL"
                strQuery = strQuery & ") ON [PRIMARY]"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' ReaderWiegandType is added here and backfilled later in this block. None of the
                ' statements in between touches System_Device_Reader_Function.
                strQuery = "ALTER TABLE System_Device_Reader_Function ADD ReaderWiegandType nvarchar(255)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try


                'Fire Alarm Log
                strQuery = "CREATE TABLE Fire_Alarm_Relation_Device_Log ("
                ' FireAlarmCode is NOT NULL. The table has an identity IDX but declares no primary
                ' key.
                strQuery = strQuery & "[IDX] [bigint] IDENTITY(1,1) NOT NULL,"
                strQuery = strQuery & "[FireAlarmCode] [nvarchar](3) NOT NULL,"
                strQuery = strQuery & "[FireAlarmDescription] [nvarchar](max) NULL,"
                ' FireAlarmDate and FireAlarmTime are fixed-width nchar(8) and nchar(6), so
                ' shorter values are stored padded with spaces.
                strQuery = strQuery & "[FireAlarmDate] [nchar](8) NULL,"
                strQuery = strQuery & "[FireAlarmTime] [nchar](6) NULL,"
                ' Confirmed is a nullable bit. New rows are NULL unless the writer sets it.
                strQuery = strQuery & "[Confirmed] [bit] NULL"
                strQuery = strQuery & ") ON [PRIMARY] TEXTIMAGE_ON [PRIMARY]"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' CommAliveDateTime and CommLogDateTime are text columns of up to 255 characters,
                ' not datetime.
                strQuery = "ALTER TABLE Comm_Device_Status ADD CommAliveDateTime nvarchar(255)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                strQuery = "ALTER TABLE Comm_Device_Status ADD CommLogDateTime nvarchar(255)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' Time_WorkDayResult was created earlier in this block without these columns, so
                ' on a new database both ADDs succeed.
                strQuery = "ALTER TABLE Time_WorkDayResult ADD WorkResultLate nvarchar(50)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' WorkingDateString is eight characters, two fewer than WorkingDate's ten.
                strQuery = "ALTER TABLE Time_WorkDayResult ADD WorkingDateString nvarchar(8)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' Dropping a column discards its data. The drop fails, and is ignored, if the
                ' column is absent or an index or constraint still depends on it. The drops below
                ' behave the same way.
                strQuery = "ALTER TABLE Log_Device_Normal DROP COLUMN LogWeekCode"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' Log_Device_Normal_View, created in the 11500 block, is created without any of
                ' the columns dropped here.
                strQuery = "ALTER TABLE Log_Device_Normal DROP COLUMN LogDeviceIP"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                strQuery = "ALTER TABLE Log_Device_Normal DROP COLUMN Log4Status"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                strQuery = "ALTER TABLE Log_Device_Normal DROP COLUMN Log2Status"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                strQuery = "ALTER TABLE Log_Device_Normal DROP COLUMN LogOutputStatus"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                strQuery = "ALTER TABLE Log_Device_Normal DROP COLUMN LogArmStatus"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' The key pairs the identity PacketIDX with SenderIPAddress, which is NOT NULL.
                strQuery = "CREATE TABLE Comm_Send_Packet_Cardholder ("
                strQuery = strQuery & "[PacketIDX] [bigint] IDENTITY(1,1) NOT NULL,"
                strQuery = strQuery & "[SenderIPAddress] [nvarchar](15) NOT NULL,"
                strQuery = strQuery & "[DestIPAddress] [nvarchar](15) NULL,"
                strQuery = strQuery & "[SystemWorkID] [nvarchar](3) NULL,"
                strQuery = strQuery & "[DeviceID] [nvarchar](3) NULL,"
                strQuery = strQuery & "[PacketCommand] [nvarchar](4) NULL,"
                ' The five PacketData columns stay at 20 characters in this table. The 11500 block
                ' widens Comm_Send_Packet's PacketData columns to 255 but does not touch this
                ' table.
                strQuery = strQuery & "[PacketData1] [nvarchar](20) NULL,"
                strQuery = strQuery & "[PacketData2] [nvarchar](20) NULL,"
                strQuery = strQuery & "[PacketData3] [nvarchar](20) NULL,"
                strQuery = strQuery & "[PacketData4] [nvarchar](20) NULL,"
                strQuery = strQuery & "[PacketData5] [nvarchar](20) NULL,"
                strQuery = strQuery & "CONSTRAINT [PK_Comm_Send_Packet_Cardholder] PRIMARY KEY CLUSTERED "
                strQuery = strQuery & "("
                strQuery = strQuery & "[PacketIDX] ASC,"
                strQuery = strQuery & "[SenderIPAddress] ASC"
                strQuery = strQuery & ")WITH (PAD_INDEX  = OFF, STATISTICS_NORECOMPUTE  = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS  = ON, ALLOW_PAGE_LOCKS  = ON) ON [PRIMARY]"
                strQuery = strQuery & ") ON [PRIMARY]"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' LastAccessDateTime and LastAccessLocation are 255-character text columns added
                ' to Data_Person with no backfill.
                strQuery = "ALTER TABLE Data_Person ADD LastAccessDateTime nvarchar(255)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                strQuery = "ALTER TABLE Data_Person ADD LastAccessLocation nvarchar(255)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' Rows with no Wiegand type get the literal text N'0: Auto'. Rows that already
                ' have a value keep it.
                strQuery = "UPDATE System_Device_Reader_Function"
                strQuery = strQuery & " SET ReaderWiegandType = N'0: Auto'"
                ' Both NULL and '' count as missing, so a rerun changes only the rows that are
                ' still empty.
                strQuery = strQuery & " WHERE ReaderWiegandType IS NULL OR ReaderWiegandType = ''"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' Replaces the two model names with the localized itm2001 text. If the language
                ' file supplied no SetupFormItem row, itm2001 is Nothing and the column is set to
                ' "".
                strQuery = "UPDATE System_Device_Reader_Fingerprint"
                strQuery = strQuery & " SET FingerprintModel = ?"
                ' Only these two exact model strings are matched. Any other value, including a
                ' different spelling, is left as stored.
                strQuery = strQuery & " WHERE FingerprintModel = N'TSG-550' OR FingerprintModel = N'TSG-750'"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    ' This single positional value fills the SET placeholder. The model names in
                    ' the WHERE clause are literals.
                    oCmd.Parameters.AddWithValue("@FingerprintModel", If(itm2001, ""))
                    ' When itm2001 was set from the language file, every matched row takes that
                    ' one text.
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' Replaced by the Code and List tables below. No rows are copied from the dropped
                ' table.
                strQuery = "DROP TABLE Fire_Alarm_Door_Group"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' The Code table has no key and no identity, so duplicate codes are accepted.
                strQuery = "CREATE TABLE Fire_Alarm_Door_Group_Code ("
                strQuery = strQuery & "[FireAlarmCode] [nvarchar](3) NULL,"
                strQuery = strQuery & "[FireAlarmName] [nvarchar](255) NULL,"
                strQuery = strQuery & "[SystemWorkID] [nvarchar](3) NULL,"
                strQuery = strQuery & "[DeviceID] [nvarchar](3) NULL,"
                strQuery = strQuery & "[InputID] [nvarchar](3) NULL,"
                ' InputStatusType is three characters here, while System_Device_Input_Exp gives
                ' its InputStatusType two.
                strQuery = strQuery & "[InputStatusType] [nvarchar](3) NULL"
                strQuery = strQuery & ") ON [PRIMARY]"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                strQuery = "CREATE TABLE Fire_Alarm_Door_Group_List ("
                strQuery = strQuery & "[IDX] [bigint] IDENTITY(1,1) NOT NULL,"
                strQuery = strQuery & "[FireAlarmCode] [nvarchar](3) NULL,"
                strQuery = strQuery & "[SystemWorkID] [nvarchar](3) NULL,"
                strQuery = strQuery & "[DeviceID] [nvarchar](3) NULL,"
                strQuery = strQuery & "[OutputID] [nvarchar](3) NULL,"
                ' Constraint names are unique per schema, so this CREATE succeeds only when no
                ' other object still holds PK_Fire_Alarm_Door_Group. The DROP above runs before
                ' this.
                strQuery = strQuery & "CONSTRAINT [PK_Fire_Alarm_Door_Group] PRIMARY KEY CLUSTERED"
                strQuery = strQuery & "("
                strQuery = strQuery & "[IDX] Asc"
                strQuery = strQuery & ")WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]"
                strQuery = strQuery & ") ON [PRIMARY]"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                'Input Relation Output
                strQuery = "CREATE TABLE Input_Relation_Output_Device_Log ("
                ' This log table has the same shape as Fire_Alarm_Relation_Device_Log: an identity
                ' IDX, a NOT NULL code, text date and time, and a Confirmed bit, with no primary
                ' key.
                strQuery = strQuery & "[IDX] [bigint] IDENTITY(1,1) NOT NULL,"
                strQuery = strQuery & "[InputRelationCode] [nvarchar](3) NOT NULL,"
                ' InputRelationOPTime is NOT NULL and five characters wide, so every log insert
                ' must supply it.
                strQuery = strQuery & "[InputRelationOPTime] [nvarchar](5) NOT NULL,"
                ' Without TEXTIMAGE_ON, the nvarchar(max) description is stored in the same
                ' filegroup as the table, here PRIMARY.
                strQuery = strQuery & "[InputRelationDescription] [nvarchar](max) NULL,"
                strQuery = strQuery & "[InputRelationDate] [nchar](8) NULL,"
                strQuery = strQuery & "[InputRelationTime] [nchar](6) NULL,"
                strQuery = strQuery & "[Confirmed] [bit] NULL"
                strQuery = strQuery & ") ON [PRIMARY]"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' The code name is stored beside each SystemWorkID, DeviceID and InputID entry.
                ' There is no key, so repeated entries are accepted.
                strQuery = "CREATE TABLE Input_Relation_Output_Group_Code ("
                strQuery = strQuery & "[InputRelationOutputGroupCode] [nvarchar](3) NULL,"
                strQuery = strQuery & "[InputRelationOutputGroupName] [nvarchar](255) NULL,"
                strQuery = strQuery & "[SystemWorkID] [nvarchar](3) NULL,"
                strQuery = strQuery & "[DeviceID] [nvarchar](3) NULL,"
                strQuery = strQuery & "[InputID] [nvarchar](3) NULL,"
                strQuery = strQuery & "[InputStatusType] [nvarchar](3) NULL"
                strQuery = strQuery & ") ON [PRIMARY]"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' Each list row carries its own output mode, on and off times and operation count,
                ' the same four columns as System_Device_Output_Group_Set_Up_List.
                strQuery = "CREATE TABLE Input_Relation_Output_Group_List("
                strQuery = strQuery & "[IDX] [bigint] IDENTITY(1,1) NOT NULL,"
                strQuery = strQuery & "[InputRelationOutputGroupCode] [nvarchar](3) NULL,"
                strQuery = strQuery & "[SystemWorkID] [nvarchar](3) NULL,"
                strQuery = strQuery & "[DeviceID] [nvarchar](3) NULL,"
                strQuery = strQuery & "[OutputID] [nvarchar](3) NULL,"
                strQuery = strQuery & "[OutputMode] [nvarchar](1) NULL,"
                strQuery = strQuery & "[OutputONTime] [nvarchar](5) NULL,"
                strQuery = strQuery & "[OutputOFFTime] [nvarchar](5) NULL,"
                strQuery = strQuery & "[OutputOperationCount] [nvarchar](5) NULL"
                strQuery = strQuery & ") ON [PRIMARY]"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                'Anti Passback
                strQuery = "DROP TABLE System_Antipassback_Master"
                ' The three System_Antipassback_* drops are independent. Each one that finds no
                ' table fails and is ignored without affecting the others.
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                strQuery = "DROP TABLE System_Antipassback_Accessable_Readers"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                strQuery = "DROP TABLE System_Antipassback_Readers"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' This drops the table created near the start of this block, together with any
                ' rows it holds. System_Device_Global_AntiPassback below takes its place with APB
                ' columns and an APBPermitDeny flag. No rows are copied across.
                strQuery = "DROP TABLE System_Device_Global_Anti_Passback"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' ID is an identity and the whole key, so the database allows any number of rows
                ' with the same device, door and reader values.
                strQuery = "CREATE TABLE System_Device_Global_AntiPassback("
                strQuery = strQuery & "[ID] [bigint] IDENTITY(1,1) NOT NULL,"
                strQuery = strQuery & "[SystemWorkID] [nvarchar](3) NULL,"
                strQuery = strQuery & "[DeviceID] [nvarchar](3) NULL,"
                strQuery = strQuery & "[DoorID] [nvarchar](3) NULL,"
                strQuery = strQuery & "[ReaderID] [nvarchar](3) NULL,"
                strQuery = strQuery & "[APBSystemWorkID] [nvarchar](3) NULL,"
                strQuery = strQuery & "[APBDeviceID] [nvarchar](3) NULL,"
                strQuery = strQuery & "[APBGlobalDeviceID] [nvarchar](3) NULL,"
                strQuery = strQuery & "[APBDoorID] [nvarchar](3) NULL,"
                strQuery = strQuery & "[APBReaderID] [nvarchar](3) NULL,"
                ' APBPermitDeny is a nullable one-character text flag with no default.
                strQuery = strQuery & "[APBPermitDeny] [nvarchar](1) NULL,"
                strQuery = strQuery & "[LastUpdateDateTime] [datetime] NULL,"
                strQuery = strQuery & "[LastUpdateLoginID] [nvarchar](20) NULL,"
                strQuery = strQuery & "[LastUpdateIP] [nvarchar](20) NULL"
                strQuery = strQuery & " CONSTRAINT [PK_System_Device_Global_AntiPassback] PRIMARY KEY CLUSTERED "
                strQuery = strQuery & "("
                strQuery = strQuery & "[ID] Asc"
                strQuery = strQuery & ")WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]"
                strQuery = strQuery & ") ON [PRIMARY]"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try


                ' This table has a single FingerprintUse bit and one template column, while the
                ' TSG table has two of each.
                strQuery = "CREATE TABLE Data_Person_Fingerprint_UC("
                strQuery = strQuery & "[IDX] [bigint] IDENTITY(1,1) NOT NULL,"
                strQuery = strQuery & "[PersonID] [nvarchar](30) NULL,"
                strQuery = strQuery & "[IDRF] [nvarchar](50) NULL,"
                strQuery = strQuery & "[EnrollNo] [bigint] NULL,"
                strQuery = strQuery & "[Password] [nvarchar](12) NULL,"
                strQuery = strQuery & "[FingerprintUse] [bit] NULL,"
                strQuery = strQuery & "[FingerprintTemplate] [ntext] NULL,"
                strQuery = strQuery & "[FingerMemo] [ntext] NULL,"
                strQuery = strQuery & "[LastUpdateDateTime] [datetime] NULL,"
                strQuery = strQuery & "[LastUpdateLoginID] [nvarchar](20) NULL,"
                strQuery = strQuery & "[LastUpdateIP] [nvarchar](20) NULL,"
                strQuery = strQuery & "CONSTRAINT [PK_Data_Person_Fingerprint_UC] PRIMARY KEY CLUSTERED "
                strQuery = strQuery & "("
                strQuery = strQuery & "[IDX] Asc"
                strQuery = strQuery & ")WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]"
                strQuery = strQuery & ") ON [PRIMARY] TEXTIMAGE_ON [PRIMARY]"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try


                ' DestIPAddress is NOT NULL here as well as SenderIPAddress, so every insert must
                ' supply both.
                strQuery = "CREATE TABLE Comm_Send_Packet_Fingerprint_UC("
                ' SenderIPAddress and DestIPAddress are 15 characters, enough for dotted IPv4
                ' text.
                strQuery = strQuery & "[PacketIDX] [bigint] IDENTITY(1,1) NOT NULL,"
                strQuery = strQuery & "[SenderIPAddress] [nvarchar](15) NOT NULL,"
                strQuery = strQuery & "[DestIPAddress] [nvarchar](15) NOT NULL,"
                strQuery = strQuery & "[TerminalID] [nvarchar](3) NULL,"
                strQuery = strQuery & "[PacketCommand] [nvarchar](4) NULL,"
                strQuery = strQuery & "[PacketData1] [nvarchar](20) NULL,"
                strQuery = strQuery & "[PacketData2] [nvarchar](20) NULL,"
                strQuery = strQuery & "[PacketData3] [nvarchar](20) NULL,"
                strQuery = strQuery & "[PacketData4] [nvarchar](20) NULL,"
                strQuery = strQuery & "[PacketData5] [nvarchar](20) NULL,"
                ' PacketStatus (two characters) and PacketResult (six) are columns that
                ' Comm_Send_Packet_Cardholder does not have.
                strQuery = strQuery & "[PacketStatus] [nvarchar](2) NULL,"
                strQuery = strQuery & "[PacketResult] [nvarchar](6) NULL,"
                strQuery = strQuery & "CONSTRAINT [PK_Comm_Send_Packet_Fingerprint_UC] PRIMARY KEY CLUSTERED "
                strQuery = strQuery & "("
                strQuery = strQuery & "[PacketIDX] ASC,"
                strQuery = strQuery & "[SenderIPAddress] Asc"
                strQuery = strQuery & ")WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]"
                strQuery = strQuery & ") ON [PRIMARY]"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' There is no key, so several rows may share a SenderIPAddress.
                strQuery = "CREATE TABLE Comm_Control_Fingerprint_UC("
                strQuery = strQuery & "[SenderIPAddress] [nvarchar](15) NOT NULL,"
                strQuery = strQuery & "[CommCommand] [nvarchar](6) NULL"
                strQuery = strQuery & ") ON [PRIMARY]"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                strQuery = "CREATE TABLE Comm_Device_Status_Fingerprint_UC("
                ' TerminalID is NOT NULL, as its role as the only key column requires.
                strQuery = strQuery & "[TerminalID] [nvarchar](3) NOT NULL,"
                strQuery = strQuery & "[ConnectionStatus] [nvarchar](1) NULL,"
                strQuery = strQuery & "[CommAliveDateTime] [nvarchar](255) NULL,"
                strQuery = strQuery & "[CommLogDateTime] [nvarchar](255) NULL,"
                ' TerminalID alone forms the key, so each terminal has one status row.
                strQuery = strQuery & "CONSTRAINT [PK_Comm_Device_Status] PRIMARY KEY CLUSTERED "
                strQuery = strQuery & "("
                strQuery = strQuery & "[TerminalID] Asc"
                strQuery = strQuery & ")WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]"
                strQuery = strQuery & ") ON [PRIMARY]"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try


                ' None of the output group tables declares a primary key, so the database does not
                ' enforce unique group codes.
                strQuery = "CREATE TABLE System_Device_Output_Group_Code("
                strQuery = strQuery & "[OutputGroupCode] [nvarchar](3) NULL,"
                strQuery = strQuery & "[OutputGroupName] [nvarchar](255) NULL"
                strQuery = strQuery & ") ON [PRIMARY]"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' Each list row places one output under an OutputGroupCode. OutputSetUpID has no
                ' foreign key to the set-up tables below.
                strQuery = "CREATE TABLE System_Device_Output_Group_List("
                strQuery = strQuery & "[IDX] [bigint] IDENTITY(1,1) NOT NULL,"
                strQuery = strQuery & "[OutputGroupCode] [nvarchar](3) NULL,"
                strQuery = strQuery & "[SystemWorkID] [nvarchar](3) NULL,"
                strQuery = strQuery & "[DeviceID] [nvarchar](3) NULL,"
                strQuery = strQuery & "[ReaderID] [nvarchar](2) NULL,"
                strQuery = strQuery & "[OutputGroupSystemWorkID] [nvarchar](3) NULL,"
                strQuery = strQuery & "[OutputGroupDeviceID] [nvarchar](3) NULL,"
                strQuery = strQuery & "[OutputSetUpID] [nvarchar](3) NULL"
                strQuery = strQuery & ") ON [PRIMARY]"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try


                ' The set-up code table has no identity and no key.
                strQuery = "CREATE TABLE System_Device_Output_Group_Set_Up_Code("
                strQuery = strQuery & "[SystemWorkID] [nvarchar](3) NULL,"
                strQuery = strQuery & "[DeviceID] [nvarchar](3) NULL,"
                strQuery = strQuery & "[OutputGroupSetUpID] [nvarchar](3) NULL,"
                strQuery = strQuery & "[OutputGroupSetUpName] [nvarchar](255) NULL"
                strQuery = strQuery & ") ON [PRIMARY]"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                strQuery = "CREATE TABLE System_Device_Output_Group_Set_Up_List("
                strQuery = strQuery & "[IDX] [bigint] IDENTITY(1,1) NOT NULL,"
                strQuery = strQuery & "[SystemWorkID] [nvarchar](3) NULL,"
                strQuery = strQuery & "[DeviceID] [nvarchar](3) NULL,"
                strQuery = strQuery & "[OutputGroupSetUpID] [nvarchar](3) NULL,"
                ' OutputGroupSetUpLocalGlobal is a single character per row.
                strQuery = strQuery & "[OutputGroupSetUpLocalGlobal] [nvarchar](1) NULL,"
                strQuery = strQuery & "[OutputSystemWorkID] [nvarchar](3) NULL,"
                strQuery = strQuery & "[OutputDeviceID] [nvarchar](3) NULL,"
                strQuery = strQuery & "[OutputID] [nvarchar](3) NULL,"
                strQuery = strQuery & "[OutputMode] [nvarchar](1) NULL,"
                strQuery = strQuery & "[OutputONTime] [nvarchar](5) NULL,"
                strQuery = strQuery & "[OutputOFFTime] [nvarchar](5) NULL,"
                strQuery = strQuery & "[OutputOperationCount] [nvarchar](5) NULL"
                strQuery = strQuery & ") ON [PRIMARY]"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                'Security_User
                strQuery = "CREATE TABLE Security_User_Auth_Company("
                ' Both Security_User_Auth_Company and Security_User_Auth_AccessRight have the same
                ' shape as Security_User_Auth_AreaFloor: an identity IDX, a UserID, one
                ' nvarchar(max) value and no primary key.
                strQuery = strQuery & "[IDX] [bigint] IDENTITY(1,1) NOT NULL,"
                strQuery = strQuery & "[UserID] [nvarchar](20) NULL,"
                strQuery = strQuery & "[Auth_Company] [nvarchar](max) NULL"
                strQuery = strQuery & ") ON [PRIMARY] TEXTIMAGE_ON [PRIMARY]"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                strQuery = "CREATE TABLE Security_User_Auth_AccessRight("
                strQuery = strQuery & "[IDX] [bigint] IDENTITY(1,1) NOT NULL,"
                strQuery = strQuery & "[UserID] [nvarchar](20) NULL,"
                strQuery = strQuery & "[Auth_AccessRight] [nvarchar](max) NULL"
                strQuery = strQuery & ") ON [PRIMARY] TEXTIMAGE_ON [PRIMARY]"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try


                ' UserType is two characters. Existing users start as NULL.
                strQuery = "ALTER TABLE Security_User_Master ADD UserType nvarchar(2)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' The three Comm_Control columns are added one per command, so a failure on one
                ' leaves the others in place.
                strQuery = "ALTER TABLE Comm_Control ADD DestPort nvarchar(5)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                strQuery = "ALTER TABLE Comm_Control ADD SystemWorkID nvarchar(3)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                strQuery = "ALTER TABLE Comm_Control ADD DeviceID nvarchar(3)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' SQL Server ignores the leading space in this SQL text.
                strQuery = " DROP TABLE System_Device_Event_Local_Output_Time_Default_2_Door_Type"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                strQuery = " DROP TABLE System_Device_Event_Local_Output_Time_Default_3_Door_Type"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                strQuery = " DROP TABLE System_Device_Event_Local_Output_Time_Default_4_Door_Type"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

            End If

            ' A stored version below "11400" is also below "11500", so a new database passes
            ' through all three blocks in order within one call. Steps here rely on that order,
            ' for example altering System_Map_Detail, which the block above creates.
            If strAppVer < "11500" Then
                ' InputEnable and InputNotification are part of this CREATE, so no backfill runs
                ' for them. New rows start NULL unless the inserting code sets them.
                strQuery = "CREATE TABLE System_Device_Input_Exp("
                ' InputIDX is an identity, so it is already unique by itself even though the key
                ' spans six columns.
                strQuery = strQuery & "[InputIDX] [bigint] IDENTITY(1,1) NOT NULL,"
                strQuery = strQuery & "[SystemWorkID] [nvarchar](3) NOT NULL,"
                strQuery = strQuery & "[DeviceID] [nvarchar](3) NOT NULL,"
                ' The doubled space after the column name is insignificant whitespace.
                strQuery = strQuery & "[ExpBoardType]  [nvarchar](2) NOT NULL,"
                ' ExpBoardType and ExpBoardIndex are two characters here and in System_Map_Detail.
                ' System_Device_ExpBoard below gives ExpBoardType ten characters and ExpBoardIndex
                ' three.
                strQuery = strQuery & "[ExpBoardIndex]  [nvarchar](2) NOT NULL,"
                strQuery = strQuery & "[InputID] [nvarchar](3) NOT NULL,"
                strQuery = strQuery & "[InputStatusType] [nvarchar](2) NULL,"
                strQuery = strQuery & "[InputOPType] [nvarchar](1) NULL,"
                strQuery = strQuery & "[InputName] [nvarchar](50) NULL,"
                strQuery = strQuery & "[InputLocationArea] [nvarchar](50) NULL,"
                strQuery = strQuery & "[InputLocationFloor] [nvarchar](10) NULL,"
                strQuery = strQuery & "[InputType] [nvarchar](1) NULL,"
                strQuery = strQuery & "[InputNONC] [nvarchar](1) NULL,"
                strQuery = strQuery & "[InputTimeschedule] [nvarchar](3) NULL,"
                strQuery = strQuery & "[InputDoorContactAlarmEnable] [nvarchar](1) NULL,"
                strQuery = strQuery & "[InputDoorContactOutput] [nvarchar](3) NULL,"
                strQuery = strQuery & "[InputDoorOpenAlarmEnable] [nvarchar](1) NULL,"
                strQuery = strQuery & "[InputDoorOpenAlarmDelayTime] [nvarchar](5) NULL,"
                strQuery = strQuery & "[InputDoorForcedOpenAlarmEnable] [nvarchar](1) NULL,"
                strQuery = strQuery & "[InputDoorForcedOpenAlarmDelayTime] [nvarchar](5) NULL,"
                ' InputMemo is ntext, which makes TEXTIMAGE_ON valid for this CREATE.
                strQuery = strQuery & "[InputMemo] [ntext] NULL,"
                strQuery = strQuery & "[LastUpdateDateTime] [datetime] NULL,"
                strQuery = strQuery & "[LastUpdateLoginID] [nvarchar](20) NULL,"
                strQuery = strQuery & "[LastUpdateIP] [nvarchar](20) NULL,"
                strQuery = strQuery & "[InputEnable] [nvarchar](1) NULL,"
                strQuery = strQuery & "[InputNotification] [nvarchar](1) NULL,"
                strQuery = strQuery & "CONSTRAINT [PK_System_Device_Input_Exp] PRIMARY KEY CLUSTERED "
                strQuery = strQuery & "("
                strQuery = strQuery & "[InputIDX] ASC,"
                strQuery = strQuery & "[SystemWorkID] ASC,"
                strQuery = strQuery & "[DeviceID] ASC,"
                strQuery = strQuery & "[ExpBoardType] ASC,"
                strQuery = strQuery & "[ExpBoardIndex] ASC,"
                strQuery = strQuery & "[InputID] Asc"
                strQuery = strQuery & ")WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]"
                strQuery = strQuery & ") ON [PRIMARY] TEXTIMAGE_ON [PRIMARY]"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' OutputTimescheduleOption and OutputEnable are created here directly. There is no
                ' backfill, so they start NULL.
                strQuery = "CREATE TABLE System_Device_Output_Exp("
                ' This is the output counterpart of System_Device_Input_Exp, with the same kind of
                ' six-column key that starts at the identity OutputIDX.
                strQuery = strQuery & "[OutputIDX] [bigint] IDENTITY(1,1) NOT NULL,"
                strQuery = strQuery & "[SystemWorkID] [nvarchar](3) NOT NULL,"
                strQuery = strQuery & "[DeviceID] [nvarchar](3) NOT NULL,"
                strQuery = strQuery & "[ExpBoardType] [nvarchar](2) NOT NULL,"
                strQuery = strQuery & "[ExpBoardIndex] [nvarchar](2) NOT NULL,"
                strQuery = strQuery & "[OutputID] [nvarchar](3) NOT NULL,"
                strQuery = strQuery & "[OutputName] [nvarchar](50) NULL,"
                strQuery = strQuery & "[OutputLocationArea] [nvarchar](50) NULL,"
                strQuery = strQuery & "[OutputLocationFloor] [nvarchar](10) NULL,"
                strQuery = strQuery & "[OutputType] [nvarchar](2) NULL,"
                strQuery = strQuery & "[OutputTimeschedule] [nvarchar](3) NULL,"
                strQuery = strQuery & "[OutputMemo] [ntext] NULL,"
                strQuery = strQuery & "[LastUpdateDateTime] [datetime] NULL,"
                strQuery = strQuery & "[LastUpdateLoginID] [nvarchar](20) NULL,"
                strQuery = strQuery & "[LastUpdateIP] [nvarchar](20) NULL,"
                strQuery = strQuery & "[OutputTimescheduleOption] [nvarchar](1) NULL,"
                strQuery = strQuery & "[OutputEnable] [nvarchar](1) NULL,"
                ' The brackets let the constraint name contain dots. Without them SQL Server would
                ' read the dots as separators between name parts.
                strQuery = strQuery & "CONSTRAINT [PK_System.Device.Output.Exp] PRIMARY KEY CLUSTERED "
                strQuery = strQuery & "("
                strQuery = strQuery & "[OutputIDX] ASC,"
                strQuery = strQuery & "[SystemWorkID] ASC,"
                strQuery = strQuery & "[DeviceID] ASC,"
                strQuery = strQuery & "[ExpBoardType] ASC,"
                strQuery = strQuery & "[ExpBoardIndex] ASC,"
                strQuery = strQuery & "[OutputID] Asc"
                strQuery = strQuery & ")WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]"
                strQuery = strQuery & ") ON [PRIMARY] TEXTIMAGE_ON [PRIMARY]"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' Widens FingerprintDeviceID to 20 characters. The 20300 block later sets it to 9.
                ' SQL Server rejects that narrowing while any stored value is longer than 9
                ' characters, and the column then stays at 20.
                strQuery = "ALTER TABLE System_Device_Reader_Fingerprint ALTER COLUMN FingerprintDeviceID nvarchar(20)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' The key spans SystemWorkID, DeviceID, ExpBoardType, ExpBoardIndex and
                ' ExpBoardAddress, all NOT NULL.
                strQuery = "CREATE TABLE System_Device_ExpBoard("
                ' All five key columns are NOT NULL, as the primary key requires.
                strQuery = strQuery & "[SystemWorkID] [nvarchar](3) NOT NULL,"
                strQuery = strQuery & "[DeviceID] [nvarchar](3) NOT NULL,"
                strQuery = strQuery & "[ExpBoardType] [nvarchar](10) NOT NULL,"
                strQuery = strQuery & "[ExpBoardIndex] [nvarchar](3) NOT NULL,"
                strQuery = strQuery & "[ExpBoardAddress] [nvarchar](3) NOT NULL,"
                strQuery = strQuery & "[ExpBoardBaudRate] [nvarchar](10) NULL,"
                strQuery = strQuery & "[ExpBoardName] [nvarchar](50) NULL,"
                strQuery = strQuery & "[ExpBoardEnable] [nvarchar](1) NULL,"
                ' Location area and floor are 100 characters here, wider than the 50 and 10 used
                ' in System_Device_Input_Exp.
                strQuery = strQuery & "[ExpBoardLocationArea] [nvarchar](100) NULL,"
                strQuery = strQuery & "[ExpBoardLocationFloor] [nvarchar](100) NULL,"
                strQuery = strQuery & "[ExpBoardMemo] [ntext] NULL,"
                ' Hardware and firmware versions are ten-character text each, the same width as
                ' System_Device's FirmwareVersion.
                strQuery = strQuery & "[ExpBoardHWVer] [nvarchar](10) NULL,"
                strQuery = strQuery & "[ExpBoardFWVer] [nvarchar](10) NULL,"
                strQuery = strQuery & "[LastUpdateDateTime] [datetime] NULL,"
                strQuery = strQuery & "[LastUpdateLoginID] [nvarchar](20) NULL,"
                strQuery = strQuery & "[LastUpdateIP] [nvarchar](20) NULL,"
                strQuery = strQuery & "CONSTRAINT [PK_System_Device_ExpBoard] PRIMARY KEY CLUSTERED "
                strQuery = strQuery & "("
                strQuery = strQuery & "[SystemWorkID] ASC,"
                strQuery = strQuery & "[DeviceID] ASC,"
                strQuery = strQuery & "[ExpBoardType] ASC,"
                strQuery = strQuery & "[ExpBoardIndex] ASC,"
                strQuery = strQuery & "[ExpBoardAddress] Asc"
                strQuery = strQuery & ")WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]"
                strQuery = strQuery & ") ON [PRIMARY] TEXTIMAGE_ON [PRIMARY]"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' Despite its name, Log_Device_Normal_View is created as a table. LogCompanyID,
                ' LogDepartmentID and LogTitleID are bigint, the same type the 11400 block gives
                ' them in Log_Device_Normal.
                strQuery = "CREATE TABLE Log_Device_Normal_View("
                strQuery = strQuery & "[LogIDX] [bigint] IDENTITY(1,1) NOT NULL,"
                ' LogDate and LogTime are eight and six characters, room for yyyyMMdd and HHmmss
                ' texts.
                strQuery = strQuery & "[LogDate] [nvarchar](8) NULL,"
                strQuery = strQuery & "[LogTime] [nvarchar](6) NULL,"
                strQuery = strQuery & "[LogType] [nvarchar](2) NULL,"
                ' LogStatus starts at two characters and is widened to three by an ALTER later in
                ' this block.
                strQuery = strQuery & "[LogStatus] [nvarchar](2) NULL,"
                strQuery = strQuery & "[LogStatusName] [nvarchar](50) NULL,"
                strQuery = strQuery & "[LogRFID] [nvarchar](20) NULL,"
                strQuery = strQuery & "[LogPIN] [nvarchar](20) NULL,"
                strQuery = strQuery & "[LogIDType] [nvarchar](2) NULL,"
                ' LogIDCredit starts at eight characters and is widened to ten later in this
                ' block, to match Log_Device_Normal.
                strQuery = strQuery & "[LogIDCredit] [nvarchar](8) NULL,"
                strQuery = strQuery & "[LogAuthType] [nvarchar](2) NULL,"
                strQuery = strQuery & "[LogDeviceID] [nvarchar](3) NULL,"
                strQuery = strQuery & "[LogDeviceName] [nvarchar](50) NULL,"
                strQuery = strQuery & "[LogReaderID] [nvarchar](2) NULL,"
                strQuery = strQuery & "[LogReaderName] [nvarchar](50) NULL,"
                strQuery = strQuery & "[LogDoorID] [nvarchar](2) NULL,"
                strQuery = strQuery & "[LogDoorName] [nvarchar](50) NULL,"
                strQuery = strQuery & "[LogInputMode] [nvarchar](3) NULL,"
                strQuery = strQuery & "[LogInputID] [nvarchar](3) NULL,"
                strQuery = strQuery & "[LogInputType] [nvarchar](3) NULL,"
                strQuery = strQuery & "[LogInputName] [nvarchar](50) NULL,"
                strQuery = strQuery & "[LogLocationArea] [nvarchar](50) NULL,"
                strQuery = strQuery & "[LogLocationFloor] [nvarchar](10) NULL,"
                strQuery = strQuery & "[LogPersonID] [nvarchar](30) NULL,"
                strQuery = strQuery & "[LogPersonLastName] [nvarchar](50) NULL,"
                strQuery = strQuery & "[LogPersonFirstName] [nvarchar](50) NULL,"
                strQuery = strQuery & "[LogCompanyID] [bigint] NULL,"
                strQuery = strQuery & "[LogCompanyName] [nvarchar](50) NULL,"
                strQuery = strQuery & "[LogDepartmentID] [bigint] NULL,"
                strQuery = strQuery & "[LogDepartmentName] [nvarchar](50) NULL,"
                strQuery = strQuery & "[LogTitleID] [bigint] NULL,"
                strQuery = strQuery & "[LogTitleName] [nvarchar](50) NULL,"
                ' LastUpdateDateTime is char(14) here, not datetime as in the other tables.
                ' Fourteen characters fit a yyyyMMddHHmmss text, and shorter values are padded
                ' with spaces.
                strQuery = strQuery & "[LastUpdateDateTime] [char](14) NULL,"
                strQuery = strQuery & "[LogSystemWorkID] [nvarchar](3) NULL"
                strQuery = strQuery & ") ON [PRIMARY]"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' ExpansionBoardUse is nullable 100-character text on System_Device. Existing
                ' devices start as NULL.
                strQuery = "ALTER TABLE System_Device ADD ExpansionBoardUse nvarchar(100)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' Eight status columns are added here, one per command, each as nullable
                ' 255-character text.
                strQuery = "ALTER TABLE Comm_Device_Status ADD LogExpAEInput4Status1 nvarchar(255)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                strQuery = "ALTER TABLE Comm_Device_Status ADD LogExpAEInput4Status2 nvarchar(255)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                strQuery = "ALTER TABLE Comm_Device_Status ADD LogExpAEInput2Status1 nvarchar(255)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                strQuery = "ALTER TABLE Comm_Device_Status ADD LogExpAEInput2Status2 nvarchar(255)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                strQuery = "ALTER TABLE Comm_Device_Status ADD LogExpREOutputStatus1 nvarchar(255)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                strQuery = "ALTER TABLE Comm_Device_Status ADD LogExpREOutputStatus2 nvarchar(255)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                strQuery = "ALTER TABLE Comm_Device_Status ADD LogExpREInput2Status1 nvarchar(255)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                strQuery = "ALTER TABLE Comm_Device_Status ADD LogExpREInput2Status2 nvarchar(255)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' These are Comm_Device_Status columns. The Log_Device_Normal columns with the
                ' same names were dropped in the 11400 block.
                strQuery = "ALTER TABLE Comm_Device_Status ALTER COLUMN Log4Status nvarchar(100)"
                ' Widening to nvarchar(100) keeps every stored value. If the column is missing,
                ' the ALTER fails and is ignored.
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                strQuery = "ALTER TABLE Comm_Device_Status ALTER COLUMN Log2Status nvarchar(100)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                strQuery = "ALTER TABLE Comm_Device_Status ALTER COLUMN LogOutputStatus nvarchar(100)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                strQuery = "ALTER TABLE Comm_Device_Status ALTER COLUMN LogArmStatus nvarchar(100)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' System_Map_Detail is created in the 11400 block. On a new database that block
                ' runs first in the same call, so the table exists by this point.
                strQuery = "ALTER TABLE System_Map_Detail ADD ExpBoardType nvarchar(2)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' ExpBoardIndex is added in its own command, so it can succeed even if the
                ' ExpBoardType add above failed.
                strQuery = "ALTER TABLE System_Map_Detail ADD ExpBoardIndex nvarchar(2)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' This table and the expansion-board one below key only on the identity ID, so the
                ' database does not prevent duplicate event settings.
                strQuery = "CREATE TABLE System_Device_Event_Output_Local_Main_Output_Time("
                ' Ten columns, SystemWorkID through LocalOutputID, are NOT NULL, so every insert
                ' must supply all ten.
                strQuery = strQuery & "[ID] [bigint] IDENTITY(1,1) NOT NULL,"
                strQuery = strQuery & "[SystemWorkID] [nvarchar](3) NOT NULL,"
                strQuery = strQuery & "[DeviceID] [nvarchar](3) NOT NULL,"
                strQuery = strQuery & "[EventBD] [nvarchar](1) NOT NULL,"
                strQuery = strQuery & "[EventBDType] [nvarchar](1) NOT NULL,"
                strQuery = strQuery & "[EventBDIndex] [nvarchar](1) NOT NULL,"
                strQuery = strQuery & "[EventType] [nvarchar](3) NOT NULL,"
                strQuery = strQuery & "[EventPT] [nvarchar](3) NOT NULL,"
                strQuery = strQuery & "[EventPTNum] [nvarchar](3) NOT NULL,"
                strQuery = strQuery & "[EventNum] [nvarchar](5) NOT NULL,"
                strQuery = strQuery & "[LocalOutputID] [nvarchar](3) NOT NULL,"
                strQuery = strQuery & "[LocalOutputMode] [nvarchar](1) NULL,"
                strQuery = strQuery & "[LocalOutputONTime] [nvarchar](5) NULL,"
                strQuery = strQuery & "[LocalOutputOFFTime] [nvarchar](5) NULL,"
                strQuery = strQuery & "[LocalOutputOperationCount] [nvarchar](5) NULL,"
                strQuery = strQuery & "[LastUpdateDateTime] [datetime] NULL,"
                strQuery = strQuery & "[LastUpdateLoginID] [nvarchar](20) NULL,"
                strQuery = strQuery & "[LastUpdateIP] [nvarchar](20) NULL,"
                strQuery = strQuery & "CONSTRAINT [PK_System_Device_Event_Output_Local_Main_Output_Time] PRIMARY KEY CLUSTERED "
                strQuery = strQuery & "("
                strQuery = strQuery & "[ID] ASC"
                strQuery = strQuery & ")WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]"
                strQuery = strQuery & ") ON [PRIMARY]"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' The expansion-board variant adds ExpBDIndex and names its output columns
                ' ExpBDOutput*. Besides ID, eleven of its columns are NOT NULL.
                strQuery = "CREATE TABLE System_Device_Event_Output_Local_Exp_Output_Time("
                strQuery = strQuery & "[ID] [bigint] IDENTITY(1,1) NOT NULL,"
                strQuery = strQuery & "[SystemWorkID] [nvarchar](3) NOT NULL,"
                strQuery = strQuery & "[DeviceID] [nvarchar](3) NOT NULL,"
                strQuery = strQuery & "[EventBD] [nvarchar](1) NOT NULL,"
                strQuery = strQuery & "[EventBDType] [nvarchar](1) NOT NULL,"
                strQuery = strQuery & "[EventBDIndex] [nvarchar](1) NOT NULL,"
                strQuery = strQuery & "[EventType] [nvarchar](3) NOT NULL,"
                strQuery = strQuery & "[EventPT] [nvarchar](3) NOT NULL,"
                strQuery = strQuery & "[EventPTNum] [nvarchar](3) NOT NULL,"
                strQuery = strQuery & "[EventNum] [nvarchar](5) NOT NULL,"
                strQuery = strQuery & "[ExpBDIndex] [nvarchar](1) NOT NULL,"
                strQuery = strQuery & "[ExpBDOutputID] [nvarchar](3) NOT NULL,"
                strQuery = strQuery & "[ExpBDOutputMode] [nvarchar](1) NULL,"
                strQuery = strQuery & "[ExpBDOutputONTime] [nvarchar](5) NULL,"
                strQuery = strQuery & "[ExpBDOutputOFFTime] [nvarchar](5) NULL,"
                strQuery = strQuery & "[ExpBDOutputOperationCount] [nvarchar](5) NULL,"
                strQuery = strQuery & "[LastUpdateDateTime] [datetime] NULL,"
                strQuery = strQuery & "[LastUpdateLoginID] [nvarchar](20) NULL,"
                strQuery = strQuery & "[LastUpdateIP] [nvarchar](20) NULL,"
                strQuery = strQuery & "CONSTRAINT [PK_System_Device_Event_Output_Local_Exp_Output_Time] PRIMARY KEY CLUSTERED "
                strQuery = strQuery & "("
                strQuery = strQuery & "[ID] ASC"
                strQuery = strQuery & ")WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]"
                strQuery = strQuery & ") ON [PRIMARY]"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' If the earlier ExpBoardType add succeeded, this one fails on the existing column
                ' and is ignored. It changes the schema only when that earlier add did not.
                strQuery = "ALTER TABLE System_Map_Detail ADD ExpBoardType nvarchar(2)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' LogStatus is given the same width in Log_Device_Normal and in the
                ' Log_Device_Normal_View table below.
                strQuery = "ALTER TABLE Log_Device_Normal ALTER COLUMN LogStatus nvarchar(3)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' Log_Device_Normal_View was created above with LogStatus nvarchar(2), so on a new
                ' database this widens it to three.
                strQuery = "ALTER TABLE Log_Device_Normal_View ALTER COLUMN LogStatus nvarchar(3)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' The name columns below are widened to 255 characters. Widening keeps every
                ' stored value.
                strQuery = "ALTER TABLE System_Device ALTER COLUMN DeviceName nvarchar(255)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                strQuery = "ALTER TABLE System_Device_Door ALTER COLUMN DoorName nvarchar(255)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' System_Device_ExpBoard is created just above with ExpBoardName nvarchar(50).
                ' This widens it to 255, matching the other name columns below.
                strQuery = "ALTER TABLE System_Device_ExpBoard ALTER COLUMN ExpBoardName nvarchar(255)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                strQuery = "ALTER TABLE System_Device_Input ALTER COLUMN InputName nvarchar(255)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' System_Device_Input_Exp is created above in this block with InputName
                ' nvarchar(50). This widens it to 255.
                strQuery = "ALTER TABLE System_Device_Input_Exp ALTER COLUMN InputName nvarchar(255)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                strQuery = "ALTER TABLE System_Device_Output ALTER COLUMN OutputName nvarchar(255)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' System_Device_Output_Exp is created above in this block with OutputName
                ' nvarchar(50). This widens it to 255.
                strQuery = "ALTER TABLE System_Device_Output_Exp ALTER COLUMN OutputName nvarchar(255)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                strQuery = "ALTER TABLE System_Device_Reader ALTER COLUMN ReaderName nvarchar(255)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' The five PacketData columns of Comm_Send_Packet are widened in separate
                ' commands, and each succeeds or fails on its own.
                strQuery = "ALTER TABLE Comm_Send_Packet ALTER COLUMN PacketData1 nvarchar(255)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                strQuery = "ALTER TABLE Comm_Send_Packet ALTER COLUMN PacketData2 nvarchar(255)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                strQuery = "ALTER TABLE Comm_Send_Packet ALTER COLUMN PacketData3 nvarchar(255)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                strQuery = "ALTER TABLE Comm_Send_Packet ALTER COLUMN PacketData4 nvarchar(255)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                strQuery = "ALTER TABLE Comm_Send_Packet ALTER COLUMN PacketData5 nvarchar(255)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' IDAccessRightID4 through IDAccessRightID10 are added again in the 20300 block,
                ' so databases that skip this block still get them. Where the columns already
                ' exist, those later adds fail and are ignored.
                strQuery = "ALTER TABLE Data_Person_Cardholder ADD IDAccessRightID4 nvarchar(3)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try
                ' IDAccessRightID4 is three characters, but IDAccessRightID5 through
                ' IDAccessRightID10 are four.
                strQuery = "ALTER TABLE Data_Person_Cardholder ADD IDAccessRightID5 nvarchar(4)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try
                strQuery = "ALTER TABLE Data_Person_Cardholder ADD IDAccessRightID6 nvarchar(4)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try
                strQuery = "ALTER TABLE Data_Person_Cardholder ADD IDAccessRightID7 nvarchar(4)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try
                strQuery = "ALTER TABLE Data_Person_Cardholder ADD IDAccessRightID8 nvarchar(4)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try
                strQuery = "ALTER TABLE Data_Person_Cardholder ADD IDAccessRightID9 nvarchar(4)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try
                strQuery = "ALTER TABLE Data_Person_Cardholder ADD IDAccessRightID10 nvarchar(4)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' LogIDCredit becomes ten characters in both log tables, which keeps the two in
                ' step.
                strQuery = "ALTER TABLE Log_Device_Normal ALTER COLUMN LogIDCredit nvarchar(10)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                strQuery = "ALTER TABLE Log_Device_Normal_View ALTER COLUMN LogIDCredit nvarchar(10)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try


                ' PacketResult becomes 255 characters here. On a new database the 20300 block then
                ' changes it again, to nvarchar(MAX).
                strQuery = "ALTER TABLE Comm_Send_Packet ALTER COLUMN PacketResult nvarchar(255)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' CommunicationStatus becomes two characters. SQL Server rejects the change while
                ' any stored value is longer than that, and the failure is ignored.
                strQuery = "ALTER TABLE Comm_Device_Status ALTER COLUMN CommunicationStatus nvarchar(2)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try
            End If

            ' The version written at the end of this method is "20300", so this block runs once:
            ' later calls read "20300" and skip it.
            If strAppVer < "20300" Then

                ' PacketCommand becomes ten characters in Comm_Send_Packet. The packet tables
                ' created in the 11400 block keep their four-character PacketCommand.
                strQuery = "ALTER TABLE Comm_Send_Packet ALTER COLUMN PacketCommand nvarchar(10)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try
                ' PacketResult was widened to 255 in the 11500 block. This sets it to MAX, which
                ' holds any longer value.
                strQuery = "ALTER TABLE Comm_Send_Packet ALTER COLUMN PacketResult nvarchar(MAX)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' These repeat the adds from the 11500 block for databases stored at "11500" or
                ' above. On a database that already has the columns, each one fails and is
                ' ignored.
                strQuery = "ALTER TABLE Data_Person_Cardholder ADD IDAccessRightID4 nvarchar(3)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try
                strQuery = "ALTER TABLE Data_Person_Cardholder ADD IDAccessRightID5 nvarchar(4)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try
                strQuery = "ALTER TABLE Data_Person_Cardholder ADD IDAccessRightID6 nvarchar(4)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try
                strQuery = "ALTER TABLE Data_Person_Cardholder ADD IDAccessRightID7 nvarchar(4)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try
                strQuery = "ALTER TABLE Data_Person_Cardholder ADD IDAccessRightID8 nvarchar(4)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try
                strQuery = "ALTER TABLE Data_Person_Cardholder ADD IDAccessRightID9 nvarchar(4)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try
                strQuery = "ALTER TABLE Data_Person_Cardholder ADD IDAccessRightID10 nvarchar(4)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try
                ' Reserved1 and Reserved2 are nullable ten-character columns with no backfill.
                strQuery = "ALTER TABLE Data_Person_Cardholder ADD Reserved1 nvarchar(10)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try
                strQuery = "ALTER TABLE Data_Person_Cardholder ADD Reserved2 nvarchar(10)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try
                ' Unregistered is a one-character flag. Existing cardholders start as NULL.
                strQuery = "ALTER TABLE Data_Person_Cardholder ADD Unregistered nvarchar(1)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' Widening to nvarchar(MAX) keeps all existing values.
                strQuery = "ALTER TABLE Data_Person  ALTER COLUMN PersonETC nvarchar(MAX)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try
                ' App_Connect_Log has an identity IDX but declares no primary key.
                strQuery = "CREATE TABLE App_Connect_Log("
                strQuery = strQuery & " [IDX] [bigint] IDENTITY(1,1) NOT NULL,"
                strQuery = strQuery & " [ConLog_IPAddress] [nvarchar](50) NULL,"
                strQuery = strQuery & " [ConLog_ID] [nvarchar](50) NULL,"
                strQuery = strQuery & " [ConLog_ID_Name] [nvarchar](255) NULL,"
                strQuery = strQuery & " [ConLog_Operation] [nvarchar](255) NULL,"
                strQuery = strQuery & " [ConLog_ConType] [nvarchar](50) NULL,"
                ' ConLog_ConDateTime is 50-character text, while ConLog_UpdateDateTime below is
                ' only eight characters.
                strQuery = strQuery & " [ConLog_ConDateTime] [nvarchar](50) NULL,"
                strQuery = strQuery & " [ConLog_Remark] [nvarchar](MAX) NULL,"
                strQuery = strQuery & " [ConLog_UpdateDateTime] [nvarchar](8) NULL"
                strQuery = strQuery & " ) ON [PRIMARY]"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' This log follows the same pattern: an identity IDX, text columns, an
                ' nvarchar(MAX) remark and an eight-character update date, with no primary key.
                strQuery = "CREATE TABLE App_User_Mngt_Log("
                strQuery = strQuery & " [IDX] [bigint] IDENTITY(1,1) NOT NULL,"
                strQuery = strQuery & " [User_Mngt_MngtUserID] [nvarchar](50) NULL,"
                strQuery = strQuery & " [User_Mngt_IPAddress] [nvarchar](50) NULL,"
                strQuery = strQuery & " [User_Mngt_Con_DateTime] [nvarchar](50) NULL,"
                strQuery = strQuery & " [User_Mngt_UserID] [nvarchar](50) NULL,"
                ' User_Mngt_Type is a single character, and its readable name goes in
                ' User_Mngt_Type_Name.
                strQuery = strQuery & " [User_Mngt_Type] [nvarchar](1) NULL,"
                strQuery = strQuery & " [User_Mngt_Type_Name] [nvarchar](50) NULL,"
                strQuery = strQuery & " [User_Mngt_Remark] [nvarchar](MAX) NULL,"
                strQuery = strQuery & " [User_Mngt_UpdateDateTime] [nvarchar](8) NULL"
                strQuery = strQuery & " ) ON [PRIMARY]"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch

                End Try

                ' This log has two nvarchar(MAX) columns, Contents and Remark.
                strQuery = "CREATE TABLE App_Cardholder_Mngt_Log("
                strQuery = strQuery & " [IDX] [bigint] IDENTITY(1,1) NOT NULL,"
                strQuery = strQuery & " [Cardholder_Mngt_UserID] [nvarchar](50) NULL,"
                strQuery = strQuery & " [Cardholder_Mngt_UserName] [nvarchar](255) NULL,"
                strQuery = strQuery & " [Cardholder_Mngt_IPAddress] [nvarchar](50) NULL,"
                strQuery = strQuery & " [Cardholder_Mngt_DateTime] [nvarchar](50) NULL,"
                strQuery = strQuery & " [Cardholder_Mngt_CardholderID] [nvarchar](50) NULL,"
                strQuery = strQuery & " [Cardholder_Mngt_Type] [nvarchar](50) NULL,"
                strQuery = strQuery & " [Cardholder_Mngt_Type_Name] [nvarchar](50) NULL,"
                strQuery = strQuery & " [Cardholder_Mngt_Contents] [nvarchar](MAX) NULL,"
                strQuery = strQuery & " [Cardholder_Mngt_Remark] [nvarchar](MAX) NULL,"
                strQuery = strQuery & " [Cardholder_Mngt_UpdateDateTime] [nvarchar](8) NULL"
                strQuery = strQuery & " ) ON [PRIMARY]"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch

                End Try
                ' There is no WHERE clause. Every row of System_Timeschedule_Default gets N'9999'
                ' in all twenty time columns each time this block runs, replacing whatever was
                ' stored.
                strQuery = "UPDATE System_Timeschedule_Default"
                ' One UPDATE sets all twenty listed columns on each row. The assignments are
                ' joined with leading commas.
                strQuery = strQuery & " SET "
                strQuery = strQuery & " [TimescheduleTime1S] = N'9999'"
                strQuery = strQuery & " ,[TimescheduleTime1E] = N'9999'"
                strQuery = strQuery & " ,[TimescheduleTime2S] = N'9999'"
                strQuery = strQuery & " ,[TimescheduleTime2E] = N'9999'"
                strQuery = strQuery & " ,[TimescheduleTime3S] = N'9999'"
                strQuery = strQuery & " ,[TimescheduleTime3E] = N'9999'"
                strQuery = strQuery & " ,[TimescheduleTime4S] = N'9999'"
                strQuery = strQuery & " ,[TimescheduleTime4E] = N'9999'"
                strQuery = strQuery & " ,[TimescheduleTime5S] = N'9999'"
                strQuery = strQuery & " ,[TimescheduleTime5E] = N'9999'"
                strQuery = strQuery & " ,[TimescheduleTime6S] = N'9999'"
                strQuery = strQuery & " ,[TimescheduleTime6E] = N'9999'"
                strQuery = strQuery & " ,[TimescheduleTime7S] = N'9999'"
                strQuery = strQuery & " ,[TimescheduleTime7E] = N'9999'"
                strQuery = strQuery & " ,[TimescheduleTime8S] = N'9999'"
                strQuery = strQuery & " ,[TimescheduleTime8E] = N'9999'"
                strQuery = strQuery & " ,[TimescheduleTime9S] = N'9999'"
                strQuery = strQuery & " ,[TimescheduleTime9E] = N'9999'"
                strQuery = strQuery & " ,[TimescheduleTime10S] = N'9999'"
                strQuery = strQuery & " ,[TimescheduleTime10E] = N'9999'"
                ' Example: with three rows in the table, this single statement sets all twenty
                ' columns in each of the three rows to N'9999'.
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch

                End Try

                ' Narrowing fails while any row holds more than 9 characters. The failure is
                ' ignored and the column keeps its current width.
                strQuery = "ALTER TABLE System_Device_Reader_Fingerprint ALTER COLUMN FingerprintDeviceID nvarchar(9)"
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' The BS2 child tables below reference this table's id through foreign keys, so it
                ' must be created first. If it is missing, each child CREATE fails and is ignored.
                ' id is CHAR(32), so shorter values are stored space-padded to 32 characters.
                strQuery = "CREATE TABLE Data_Person_Fingerprint_BS2User(" & _
                    "id CHAR(32) NOT NULL," & _
                    " PersonID NVARCHAR(30)," & _
                    " formatVersion INTEGER," & _
                    " flag INTEGER," & _
                    " version INTEGER," & _
                    " fingerChecksum INTEGER," & _
                    " faceChecksum INTEGER," & _
                    " PRIMARY KEY(" & _
                    "id))"

                ' If this CREATE fails for any reason other than the table already existing, the
                ' child tables and the view after it fail too, since each of them references this
                ' table.
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' With ON DELETE CASCADE, deleting a Data_Person_Fingerprint_BS2User row also
                ' deletes that user's rows here. The same holds for every BS2 child table below.
                ' None of these child tables declares a primary key, so duplicate rows are
                ' accepted.
                strQuery = "CREATE TABLE Data_Person_Fingerprint_BS2UserSetting(" & _
                    "userID CHAR(32)," & _
                    " startTime INTEGER," & _
                    " endTime INTEGER," & _
                    " fingerAuthMode INTEGER," & _
                    " cardAuthMode INTEGER," & _
                    " idAuthMode INTEGER," & _
                    " securityLevel INTEGER," & _
                    " FOREIGN KEY(userID) REFERENCES" & _
                    " Data_Person_Fingerprint_BS2User(id)" & _
                    " ON DELETE CASCADE)"

                ' userID is nullable. SQL Server checks a foreign key only for non-NULL values, so
                ' a settings row with no user is accepted.
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' userName is CHAR(192), so shorter values are stored space-padded to 192
                ' characters.
                strQuery = "CREATE TABLE Data_Person_Fingerprint_BS2UserName(" & _
                    "userID CHAR(32)," & _
                    " userName CHAR(192)," & _
                    " FOREIGN KEY(userID) REFERENCES Data_Person_Fingerprint_BS2User(id)" & _
                    " ON DELETE CASCADE)"

                ' This has the same foreign key and cascade as the settings table, and a user can
                ' have several name rows.
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' varbinary(MAX) holds the hash as raw bytes of any length.
                strQuery = "CREATE TABLE Data_Person_Fingerprint_BS2PinCode(" & _
                    "userID CHAR(32)," & _
                    " hash varbinary(MAX)," & _
                    " FOREIGN KEY(userID) REFERENCES Data_Person_Fingerprint_BS2User(id)" & _
                    " ON DELETE CASCADE)"

                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' Card rows keep type and size ints beside a varbinary(MAX) data column.
                strQuery = "CREATE TABLE Data_Person_Fingerprint_BS2CSNCard(" & _
                    "userID CHAR(32)," & _
                    " type INTEGER," & _
                    " size INTEGER," & _
                    " data varbinary(MAX)," & _
                    " FOREIGN KEY(userID) REFERENCES Data_Person_Fingerprint_BS2User(id)" & _
                    " ON DELETE CASCADE)"

                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' templateFormat is NOT NULL, so every fingerprint insert must supply it.
                strQuery = "CREATE TABLE Data_Person_Fingerprint_BS2Fingerprint(" & _
                    "userID CHAR(32)," & _
                    " fingerIndex INTEGER," & _
                    " flag INTEGER," & _
                    " data varbinary(MAX) ," & _
                    " templateFormat INTEGER NOT NULL," & _
                    " FOREIGN KEY(userID) REFERENCES Data_Person_Fingerprint_BS2User(id)" & _
                    " ON DELETE CASCADE)"

                ' Each fingerprint row has a fingerIndex and a flag. Nothing prevents two rows
                ' with the same userID and fingerIndex.
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' Face image and template data are ntext, with imageLen and numOfTemplate stored
                ' as separate ints.
                strQuery = "CREATE TABLE Data_Person_Fingerprint_BS2Face(" & _
                    "userID CHAR(32)," & _
                    " faceIndex INTEGER," & _
                    " numOfTemplate INTEGER," & _
                    " flag INTEGER," & _
                    " imageLen INTEGER," & _
                    " imageData ntext," & _
                    " templateData ntext," & _
                    " FOREIGN KEY(userID) REFERENCES Data_Person_Fingerprint_BS2User(id)" & _
                    " ON DELETE CASCADE)"

                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' One row per access group assigned to the user. Without a key, the same group can
                ' be stored twice.
                strQuery = "CREATE TABLE Data_Person_Fingerprint_BS2UserAccessGroup(" & _
                    "userID CHAR(32)," & _
                    " accessGroupId INTEGER," & _
                    " FOREIGN KEY(userID) REFERENCES Data_Person_Fingerprint_BS2User(id)" & _
                    " ON DELETE CASCADE)"

                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' Photo data is ntext, with its size stored in a separate int column.
                strQuery = "CREATE TABLE Data_Person_Fingerprint_BS2UserPhoto(" & _
                    "userID CHAR(32)," & _
                    " size INTEGER," & _
                    " data ntext," & _
                    " FOREIGN KEY(userID) REFERENCES Data_Person_Fingerprint_BS2User(id)" & _
                    " ON DELETE CASCADE)"

                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try
                ' userPhrase is CHAR(128), so shorter values are stored space-padded.
                strQuery = "CREATE TABLE Data_Person_Fingerprint_BS2UserPhrase(" & _
                    "userID CHAR(32)," & _
                    " userPhrase CHAR(128)," & _
                    " FOREIGN KEY(userID) REFERENCES Data_Person_Fingerprint_BS2User(id)" & _
                    " ON DELETE CASCADE)"

                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try

                ' Job rows pair an int code with a CHAR(48) label, which is padded with spaces to
                ' 48 characters.
                strQuery = "CREATE TABLE Data_Person_Fingerprint_BS2Job(" & _
                    "userID CHAR(32)," & _
                    " code INTEGER," & _
                    " label CHAR(48)," & _
                    " FOREIGN KEY(userID) REFERENCES Data_Person_Fingerprint_BS2User(id)" & _
                    " ON DELETE CASCADE)"

                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try
                ' SQL Server requires the referenced tables to exist when a view is created, so
                ' this must stay after the BS2 tables. CREATE VIEW must be the only statement in
                ' its batch, which holds because it is sent as its own command. Each count is a
                ' correlated subquery that returns 0 when there are no child rows. For example, a
                ' user with two fingerprint rows and no faces gets numFingers 2 and numFaces 0.
                strQuery = "CREATE VIEW Data_Person_Fingerprint_BS2UserView AS" & _
                    " SELECT Data_Person_Fingerprint_BS2User.id AS userID," & _
                    " Data_Person_Fingerprint_BS2User.formatVersion," & _
                    " Data_Person_Fingerprint_BS2User.flag," & _
                    " Data_Person_Fingerprint_BS2User.version," & _
                    " Data_Person_Fingerprint_BS2User.fingerChecksum," & _
                    " Data_Person_Fingerprint_BS2User.faceChecksum," & _
                    " (SELECT COUNT(Data_Person_Fingerprint_BS2CSNCard.userID) FROM Data_Person_Fingerprint_BS2CSNCard" & _
                    " WHERE Data_Person_Fingerprint_BS2CSNCARD.userID =" & _
                    " Data_Person_Fingerprint_BS2User.id) AS numCards," & _
                    " (SELECT COUNT(Data_Person_Fingerprint_BS2Fingerprint.userID)" & _
                    " FROM Data_Person_Fingerprint_BS2Fingerprint" & _
                    " WHERE Data_Person_Fingerprint_BS2Fingerprint.userID =" & _
                    " Data_Person_Fingerprint_BS2User.id) as numFingers," & _
                    " (SELECT COUNT(Data_Person_Fingerprint_BS2Face.userID) FROM Data_Person_Fingerprint_BS2Face" & _
                    " WHERE Data_Person_Fingerprint_BS2Face.userID =" & _
                    " Data_Person_Fingerprint_BS2User.id) AS numFaces" & _
                    " FROM Data_Person_Fingerprint_BS2User"
                ' CREATE VIEW fails if the view already exists, so the view is created only by a
                ' run of this block in which it is still absent.
                Try
                    oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                    oCmd.ExecuteNonQuery()
                Catch
                End Try
            End If

            'Update the new version
            strQuery = "DELETE FROM App_Info"
            ' The delete and the insert are separate commands with no transaction around them. If
            ' the insert fails after the delete succeeds, App_Info is left empty. The next start
            ' then reads "" and runs every block again.
            Try
                ' DELETE removes every row. After this and the INSERT below both succeed, App_Info
                ' holds exactly one row, and the next version read returns that row's AP_VERSION.
                oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                oCmd.ExecuteNonQuery()
            Catch
            End Try

            ' The version row is written even when steps above failed, because every failure was
            ' swallowed. A step that failed is not retried on the next start, since the stored
            ' version then reads "20300".
            strQuery = "INSERT INTO [App_Info]"
            ' The columns are named, so the VALUES must follow the same order: APP_TITLE first,
            ' then AP_VERSION.
            strQuery = strQuery & "(APP_TITLE,AP_VERSION)"
            strQuery = strQuery & " VALUES"
            ' The next start compares this value against the thresholds. "20300" is at or above
            ' all of them, so every block is skipped.
            strQuery = strQuery & "(N'VantagePoint', N'20300')"
            Try
                oCmd = New OleDb.OleDbCommand(strQuery, DatabaseHelper.gDatabaseConnection)
                oCmd.ExecuteNonQuery()
            Catch
            End Try
        End Using  'formWait
    End Sub
End Module
