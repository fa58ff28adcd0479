' Stand-in for DevExpress WinForms editors (commercial, not to be had here): each control is the
' plain WinForms control that does its work, with the members that the mailer calls.

Namespace XtraEditors

    Public Enum FormShowMode
        [Default]
        AfterInitialization
    End Enum

    Public NotInheritable Class XtraMessageBox

        Private Sub New()
        End Sub

        Public Shared Function Show(text As String) As DialogResult
            Return MessageBox.Show(text)
        End Function

        Public Shared Function Show(text As String, caption As String, buttons As MessageBoxButtons, icon As MessageBoxIcon) As DialogResult
            Return MessageBox.Show(text, caption, buttons, icon)
        End Function
    End Class

    Public NotInheritable Class XtraInputBox

        Private Sub New()
        End Sub

        Public Shared Function Show(prompt As String, title As String, defaultResponse As String) As String
            Return Microsoft.VisualBasic.Interaction.InputBox(prompt, title, defaultResponse)
        End Function
    End Class

    Public Class TextEdit
        Inherits TextBox
    End Class

    Public Class ButtonEdit
        Inherits TextEdit
    End Class

    Public Class ListBoxControl
        Inherits ListBox
    End Class

    Public Class SimpleButton
        Inherits Button
    End Class

    Public Class ToggleSwitch
        Inherits CheckBox

        Public Property IsOn As Boolean
            Get
                Return Checked
            End Get
            Set(value As Boolean)
                Checked = value
            End Set
        End Property
    End Class

End Namespace

Namespace XtraBars.Ribbon

    Public Class RibbonForm
        Inherits Form

        Protected Overridable ReadOnly Property ShowMode As XtraEditors.FormShowMode
            Get
                Return XtraEditors.FormShowMode.Default
            End Get
        End Property
    End Class

End Namespace

Namespace XtraLayout

    ''' <summary>
    ''' These layout classes are empty in this stub, unlike DevExpress, where they place and size
    ''' the controls of a LayoutControl.
    ''' </summary>
    Public Class LayoutControlItem
    End Class

    Public Class LayoutControlGroup
    End Class

    Public Class EmptySpaceItem
    End Class

    Public Class SimpleSeparator
    End Class

End Namespace

Namespace Utils

    Public NotInheritable Class Guard

        Private Sub New()
        End Sub

        Public Shared Sub ArgumentNotNull(value As Object, name As String)
            If value Is Nothing Then Throw New ArgumentNullException(name)
        End Sub
    End Class

End Namespace

Namespace Office.Services

    Public Interface IUriProvider
        Function CreateCssUri(rootUri As String, styleText As String, relativeUri As String) As String
        Function CreateImageUri(rootUri As String, image As Utils.OfficeImage, relativeUri As String) As String
    End Interface

End Namespace

Namespace Office.Utils

    Public Class OfficeImage

        Public Sub New(nativeImage As Image)
            Me.NativeImage = nativeImage
        End Sub

        Public ReadOnly Property NativeImage As Image
    End Class

End Namespace
