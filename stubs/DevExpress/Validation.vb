' Stand-in for the DevExpress validation provider: rules set per editor, checked by Validate()
' (Manual) or when an editor is left (Auto), failures marked beside the editor with the rule's
' ErrorText through a WinForms ErrorProvider. Mode None checks nothing and hides the marks.
Imports System.ComponentModel

Namespace DevExpress.XtraEditors.DXErrorProvider

    Public Enum ValidationMode
        Auto
        Manual
        None
    End Enum

    Public Enum ConditionOperator
        IsNotBlank
        NotEquals
    End Enum

    Public Enum ErrorType
        [Default]
        Information
    End Enum

    Public Class ConditionValidationRule
        Public Property ConditionOperator As ConditionOperator
        Public Property ErrorText As String = ""
        Public Property ErrorType As ErrorType
        Public Property Value1 As Object

        Friend Function IsValid(ByVal editor As Control) As Boolean
            Select Case ConditionOperator
                Case ConditionOperator.IsNotBlank
                    Return editor.Text.Trim() <> ""
                Case Else
                    Return editor.Text <> CStr(Value1)
            End Select
        End Function
    End Class

    Public Class DXValidationProvider
        Inherits Component
        Implements ISupportInitialize
        Private ReadOnly mRules As New Dictionary(Of Control, ConditionValidationRule)
        Private ReadOnly mMarks As New ErrorProvider With {.BlinkStyle = ErrorBlinkStyle.NeverBlink}
        Private mMode As ValidationMode = ValidationMode.Auto

        Public Sub New(ByVal container As IContainer)
            container.Add(Me)
        End Sub

        Public Property ValidationMode As ValidationMode
            Get
                Return mMode
            End Get
            Set(ByVal value As ValidationMode)
                mMode = value
                If value = ValidationMode.None Then mMarks.Clear()
            End Set
        End Property

        Public Sub SetValidationRule(ByVal editor As Control, ByVal rule As ConditionValidationRule)
            If Not mRules.ContainsKey(editor) Then
                AddHandler editor.Validated, Sub() If mMode = ValidationMode.Auto Then Check(editor)
            End If
            mRules(editor) = rule
        End Sub

        ''' <summary>Checks every rule and marks the failing editors; True when all pass.</summary>
        Public Function Validate() As Boolean
            Dim allValid As Boolean = True
            For Each editor In mRules.Keys
                If Not Check(editor) Then allValid = False
            Next
            Return allValid
        End Function

        Private Function Check(ByVal editor As Control) As Boolean
            Dim rule As ConditionValidationRule = mRules(editor)
            Dim valid As Boolean = rule.IsValid(editor)
            ' The rule's ErrorType is not used here: every failing editor gets the ErrorProvider's
            ' one error icon, whereas DevExpress picks the icon from the error type, such as an
            ' information icon for Information.
            If mMode <> ValidationMode.None Then mMarks.SetError(editor, If(valid, "", rule.ErrorText))
            Return valid
        End Function

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then mMarks.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace
