''' <summary>
''' Specifies the control to show the content of a <see cref="abDataBase"/> object in a grid by setting the DataBase property.
''' </summary>
Friend Class ucDataTable
    ''' <summary>
    ''' Can differ from the grid's DataSource: the setter below rebinds only for a non-Nothing
    ''' value, and a later LoadCSV on the database swaps its table without rebinding.
    ''' </summary>
    Private m_dataBase As abDataBase
    Public Property DataBase() As abDataBase
        Get
            Return m_dataBase
        End Get
        Set(ByVal value As abDataBase)
            m_dataBase = value
            ' Assigning Nothing clears the database reference but leaves the grid on its previous
            ' table. The status then shows that table's row count without a name.
            If Not value Is Nothing Then
                DataGridView1.DataSource = m_dataBase.DataTable
            End If
        End Set
    End Property

    ''' <summary>
    ''' Updates the GUI elements displaying the current database information.
    ''' </summary>
    Sub UpdateGUI()
        Dim dt As DataTable = CType(DataGridView1.DataSource, DataTable)
        If dt Is Nothing Then
            Me.LabelStatus.Text = String.Empty
        ElseIf Not m_dataBase Is Nothing AndAlso m_dataBase.Name <> "" Then
            ' For example, "Cows - 12 datasets" for a database named Cows with 12 rows.
            Me.LabelStatus.Text = String.Format("{0} - {1} datasets", m_dataBase.Name, dt.Rows.Count)
        Else
            Me.LabelStatus.Text = String.Format("{0} datasets", dt.Rows.Count)
        End If
    End Sub

    Private Sub DataGridView1_DataSourceChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView1.DataSourceChanged
        UpdateGUI()
    End Sub

    ''' <summary>
    ''' Refreshes the row count after an edited or newly added row is committed.
    ''' </summary>
    Private Sub DataGridView1_RowValidated(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.RowValidated
        UpdateGUI()
    End Sub

    Private Sub DataGridView1_UserDeletedRow(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowEventArgs) Handles DataGridView1.UserDeletedRow
        UpdateGUI()
    End Sub

    Public Sub New()

        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()
        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Me.LabelStatus.Text = ""

        With Me.DataGridView1
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            .BackgroundColor = SystemColors.Window
            .BorderStyle = BorderStyle.None
        End With
        ' Moves the grid to the front of the z-order. Docking lays out the later control first, so
        ' the label takes the bottom strip and the filled grid takes only the remaining space
        ' instead of sitting under the label.
        Me.Controls.SetChildIndex(Me.DataGridView1, 0)
    End Sub

End Class
