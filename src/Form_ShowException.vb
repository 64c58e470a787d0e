Imports System.Windows.Forms

Friend Class Form_ShowException
#Region "Construction"

  Public Sub New()
    ' This call is required by the Windows Form Designer.
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.

  End Sub

#End Region

#Region "Exception handling"

  ''' <summary>
  ''' Start is an instance method, but it builds and shows a separate new form, so the instance it
  ''' is called on is never displayed; ShowDialog blocks until that new form closes.
  ''' </summary>
  Public Sub [Start](ByVal ex As Exception)
    Dim form As New Form_ShowException
    form.ButtonMessage.Text = ex.Message
    ' ToString gives the exception type, message, inner exceptions and stack trace, shown in the
    ' read-only scrolling details box, while only the short message goes on the button.
    form.TextBoxDetails.Text = ex.ToString()
    form.ShowDialog()
    form.Dispose()
  End Sub

  Private Sub FormException_KeyPress(ByVal sender As Object,
    ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress

    ' The designer sets KeyPreview, so the form sees Escape even while a child control has focus.
    If e.KeyChar = CChar(ChrW(Keys.Escape)) Then
      Me.Close()
    End If
  End Sub

  Private Sub FormException_Load(ByVal sender As Object,
    ByVal e As System.EventArgs) Handles MyBase.Load
    System.Media.SystemSounds.Hand.Play()
    ButtonMessage.Image = SystemIcons.Hand.ToBitmap
  End Sub

  Private Sub FormException_Shown(ByVal sender As Object,
    ByVal e As System.EventArgs) Handles MyBase.Shown

    ' Focus is moved in Shown, so Enter or Space triggers the button's Click and closes the
    ' dialog.
    ButtonMessage.Focus()
  End Sub

  Private Sub ButtonMessage_Click(ByVal sender As System.Object,
    ByVal e As System.EventArgs) Handles ButtonMessage.Click

    Me.Close()
  End Sub

#End Region
End Class
