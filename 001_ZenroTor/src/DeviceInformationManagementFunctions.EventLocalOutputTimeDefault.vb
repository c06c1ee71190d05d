Imports System.Data.SqlClient
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraEditors
Imports System.Windows.Forms
Partial Public Module DeviceInformationManagementFunctions

#Region "Device Event Local Output Timing Definition"
    ''' <summary>
    ''' Local output timing definition of a device event
    ''' </summary>
    ''' <remarks></remarks>
    Public Class DvcEvtLcOupTimeDef
        ''' <summary>
        ''' All ten fields are Strings, including the on time, off time and count, so no range or
        ''' unit is checked here and callers must convert the values themselves.
        ''' </summary>
        Private _DvcType As String
        Private _DrCtrlType As String
        Private _EvtType As String
        Private _EvtID As String
        Private _EvtNo As String
        Private _LcOupID As String
        Private _LcOupMode As String
        Private _LcOupOnTime As String
        Private _LcOupOffTime As String
        Private _LcOupOpCount As String

        ''' <summary>
        ''' An unset property returns Nothing, not an empty string, so callers that compare with ""
        ''' must also handle Nothing.
        ''' </summary>
        Public Property DvcType() As String
            Get
                Return _DvcType
            End Get
            Set(ByVal value As String)
                _DvcType = value
            End Set
        End Property

        Public Property DrCtrlType() As String
            Get
                Return _DrCtrlType
            End Get
            Set(ByVal value As String)
                _DrCtrlType = value
            End Set
        End Property

        Public Property EvtType() As String
            Get
                Return _EvtType
            End Get
            Set(ByVal value As String)
                _EvtType = value
            End Set
        End Property

        Public Property EvtID() As String
            Get
                Return _EvtID
            End Get
            Set(ByVal value As String)
                _EvtID = value
            End Set
        End Property

        Public Property EvtNo() As String
            Get
                Return _EvtNo
            End Get
            Set(ByVal value As String)
                _EvtNo = value
            End Set
        End Property

        Public Property LcOupID() As String
            Get
                Return _LcOupID
            End Get
            Set(ByVal value As String)
                _LcOupID = value
            End Set
        End Property

        Public Property LcOupMode() As String
            Get
                Return _LcOupMode
            End Get
            Set(ByVal value As String)
                _LcOupMode = value
            End Set
        End Property

        ''' <summary>
        ''' The on time and off time are kept as text exactly as assigned, and no check ties them to
        ''' LcOupMode or LcOupOpCount.
        ''' </summary>
        Public Property LcOupOnTime() As String
            Get
                Return _LcOupOnTime
            End Get
            Set(ByVal value As String)
                _LcOupOnTime = value
            End Set
        End Property

        Public Property LcOupOffTime() As String
            Get
                Return _LcOupOffTime
            End Get
            Set(ByVal value As String)
                _LcOupOffTime = value
            End Set
        End Property

        Public Property LcOupOpCount() As String
            Get
                Return _LcOupOpCount
            End Get
            Set(ByVal value As String)
                _LcOupOpCount = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' The default local-output timing of a new controller's events, which the insert loops of
    ''' InsertReaderDoorInputOutputDefaultData look up (an event with no entry gets mode 3 and
    ''' zeros). Only a granted access on a reader has a default: each EVENT_READER_*_GRNT event of a
    ''' door's entry or exit reader switches that door's relay (DoorRelay) on, OUTPUT_OP_ON, for
    ''' OUTPUT_DEFAULT_TIME seconds, once. Nothing else gets a default. The doors are laid out as
    ''' the door block of that routine writes them for each device type and door control type; any
    ''' other pair gets no entry. The input lookups there compare no event type, so they also
    ''' match these entries for the inputs numbered like the readers.
    ''' </summary>
    Public Function SetSystemDeviceEventLocalOutputTimeDefault(ByVal strDeviceType As String, ByVal strDoorControlType As String) As List(Of DvcEvtLcOupTimeDef)
        Dim lstDefault As New List(Of DvcEvtLcOupTimeDef)
        ' One "entry reader,exit reader,DoorRelay" group per door; exit reader 0 is a single-reader
        ' door.
        Dim strDoors As String = ""

        Select Case strDeviceType & "/" & strDoorControlType
            Case "VC2M/0"
                strDoors = "1,0,1 2,0,2"
            Case "VC2M/1"
                strDoors = "1,2,1"
            Case "VC4/0"
                strDoors = "1,0,1 2,0,3 3,0,5 4,0,7"
            Case "VC4/1"
                strDoors = "1,2,1 3,4,3"
            Case "VC4/2"
                strDoors = "1,0,1 2,0,3 3,4,5"
            Case "VC8/0"
                strDoors = "1,0,1 2,0,2 3,0,3 4,0,4 5,0,5 6,0,6 7,0,7 8,0,8"
            Case "VC8/1"
                strDoors = "1,0,1 2,0,2 3,0,3 4,0,4 5,0,5 6,0,6 7,8,7"
            Case "VC8/2"
                strDoors = "1,0,1 2,0,2 3,0,3 4,0,4 5,6,5 7,8,7"
            Case "VC8/3"
                strDoors = "1,0,1 2,0,2 3,4,3 5,6,5 7,8,7"
            Case "VC8/4"
                strDoors = "1,2,1 3,4,3 5,6,5 7,8,7"
            Case "VC2/0"
                strDoors = "1,0,1 2,0,3"
            Case "VC2/1"
                strDoors = "1,2,1"
        End Select

        For Each strDoor As String In strDoors.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            Dim strDoorItems() As String = strDoor.Split(","c)
            For Each strReader As String In New String() {strDoorItems(0), strDoorItems(1)}
                If strReader = "0" Then Continue For
                For iEvent As Integer = EVENT_READER_NORMAL_ACCESS_GRNT To EVENT_READER_GUIDE_CARD_GRNT
                    Dim oDefault As New DvcEvtLcOupTimeDef
                    oDefault.DvcType = strDeviceType
                    oDefault.DrCtrlType = strDoorControlType
                    oDefault.EvtType = CStr(EVENT_TYPE_READER)
                    oDefault.EvtID = strReader
                    oDefault.EvtNo = CStr(iEvent)
                    oDefault.LcOupID = strDoorItems(2)
                    oDefault.LcOupMode = CStr(OUTPUT_OP_ON)
                    oDefault.LcOupOnTime = CStr(OUTPUT_DEFAULT_TIME)
                    oDefault.LcOupOffTime = "0"
                    oDefault.LcOupOpCount = "1"
                    lstDefault.Add(oDefault)
                Next
            Next
        Next

        Return lstDefault
    End Function
#End Region

End Module
