''' <summary>
''' Shows a database error in a multi-line text box (DatabaseHelper).
''' </summary>
Public Class UserMessageForm
End Class
