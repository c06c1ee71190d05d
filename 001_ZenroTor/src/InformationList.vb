''' <summary>
''' Holds one record of three strings (a type, an ID and a name), filled together by the constructor
''' and each readable and writable through its own property. Nothing is checked or converted, so
''' null, empty or duplicate values are stored and returned exactly as given.
''' </summary>
Public Class InformationList
    Private _InfoType As String
    Private _InfoID As String
    Private _InfoName As String


    Public Sub New(ByVal InfoType As String, ByVal InfoID As String, ByVal InfoName As String)
        _InfoType = InfoType
        _InfoID = InfoID
        _InfoName = InfoName
    End Sub

    Public Property InfoType() As String
        Set(ByVal value As String)
            _InfoType = value
        End Set
        Get
            Return _InfoType
        End Get
    End Property

    Public Property InfoID() As String
        Set(ByVal value As String)
            _InfoID = value
        End Set
        Get
            Return _InfoID
        End Get
    End Property

    Public Property InfoName() As String
        Set(ByVal value As String)
            _InfoName = value
        End Set
        Get
            Return _InfoName
        End Get
    End Property

End Class
