' Stand-in for DevExpress's TokenEdit (commercial, not to be had here): a text box holding tokens
' separated by EditValueSeparatorChar. A value set in code shows as it is; what the user types is
' split at the separator and each new token is raised through ValidateToken and dropped when
' invalid.

Namespace XtraEditors

    Public Enum TokenEditMode
        [Default]
        Manual
    End Enum

    Public Class TokenEditValidateTokenEventArgs
        Inherits EventArgs

        Public Sub New(description As String)
            Me.Description = description
        End Sub

        Public ReadOnly Property Description As String
        Public Property IsValid As Boolean = True
    End Class

    Public Class TokenEdit
        Inherits TextBox

        Private ReadOnly tokens As New List(Of String)

        Public Event ValidateToken(sender As Object, e As TokenEditValidateTokenEventArgs)

        Public ReadOnly Property Properties As New Repository.RepositoryItemTokenEdit

        ''' <summary>The tokens joined by the separator char; Nothing when there is none.</summary>
        Public Property EditValue As Object
            Get
                If tokens.Count = 0 Then Return Nothing
                Return String.Join(Properties.EditValueSeparatorChar, tokens)
            End Get
            Set(value As Object)
                tokens.Clear()
                If value IsNot Nothing Then tokens.AddRange(Teile(value.ToString()))
                Text = If(value Is Nothing, "", value.ToString())
            End Set
        End Property

        Private Function Teile(wert As String) As IEnumerable(Of String)
            Return wert.Split(Properties.EditValueSeparatorChar).Select(Function(t) t.Trim()).Where(Function(t) t <> "")
        End Function

        ''' <summary>What the user typed: new tokens are validated, invalid ones dropped.</summary>
        Protected Overrides Sub OnValidating(e As System.ComponentModel.CancelEventArgs)
            Dim gueltig As New List(Of String)
            For Each token In Teile(Text)
                If Not tokens.Contains(token) Then
                    Dim pruefung As New TokenEditValidateTokenEventArgs(token)
                    RaiseEvent ValidateToken(Me, pruefung)
                    If Not pruefung.IsValid Then Continue For
                End If
                If Not gueltig.Contains(token) Then gueltig.Add(token)
            Next
            EditValue = If(gueltig.Count = 0, Nothing, String.Join(Properties.EditValueSeparatorChar, gueltig))
            MyBase.OnValidating(e)
        End Sub
    End Class

End Namespace

Namespace XtraEditors.Repository

    Public Class RepositoryItemTokenEdit
        Public Property EditValueSeparatorChar As Char = ","c
        Public Property EditMode As TokenEditMode
    End Class

End Namespace
