Friend Class FormSelectDb
#Region "Properties"

  ''' <summary>
  ''' Holds a zero-based combo index, not the number shown: index 0 is the item "1" and index 9 is
  ''' "10". It is read on Load to preselect an item, and written only by OK.
  ''' </summary>
  Private m_databaseNumber As Integer = 0
  Public Property DatabaseNumber() As Integer
    Get
      Return m_databaseNumber
    End Get
    Set(ByVal Value As Integer)
      m_databaseNumber = Value
    End Set
  End Property

  ''' <summary>
  ''' Sets the OK button's text, not the window title.
  ''' </summary>
  Public Property Caption() As String
    Get
      Return OK_Button.Text
    End Get
    Set(ByVal Value As String)
      OK_Button.Text = Value
    End Set
  End Property

#End Region

  Private Sub OK_Button_Click(ByVal sender As System.Object, _
                              ByVal e As System.EventArgs) Handles OK_Button.Click
    ' SelectedIndex is zero-based, so picking "3" stores 2.
    DatabaseNumber = ComboBoxDbNumber.SelectedIndex
    Me.DialogResult = System.Windows.Forms.DialogResult.OK
    Me.Close()
  End Sub

  Private Sub Cancel_Button_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs) Handles Cancel_Button.Click
    ' Cancel leaves DatabaseNumber as it was before the dialog opened.
    Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.Close()
  End Sub

  Private Sub FormSelectDb_Load(ByVal sender As System.Object,
                                ByVal e As System.EventArgs) Handles Me.Load
    For i As Int32 = 1 To 10
      Me.ComboBoxDbNumber.Items.Add(CStr(i))
    Next
    ' DatabaseNumber must be set before showing the dialog, and must be 0 to 9; any other value
    ' makes the SelectedIndex setter throw ArgumentOutOfRangeException. The default of 0
    ' preselects "1".
    Me.ComboBoxDbNumber.SelectedIndex = DatabaseNumber
  End Sub

End Class
