''' <summary>
''' Reads an XML file into a DataSet: each element under the root is a table, its child elements
''' the columns.
''' </summary>
Public Module XmlHelper
    Public Function ReadXMLFile(ByVal strFileName As String) As DataSet
        Dim data As New DataSet()
        data.ReadXml(strFileName)
        Return data
    End Function
End Module
