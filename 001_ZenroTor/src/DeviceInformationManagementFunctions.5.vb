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
#End Region

End Module
