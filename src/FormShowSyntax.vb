Friend Class FormShowSyntax

    ''' <summary>
    ''' The window title comes from appVersionString, and the help text is built only here, once per
    ''' load; makeText only appends, so calling it a second time would repeat every line below the
    ''' first set.
    ''' </summary>
    Private Sub FormShowSyntax_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Text = appVersionString()
        LabelIcon.Image = System.Drawing.SystemIcons.Information.ToBitmap
        makeText()
    End Sub

    Private Sub makeText()
        With RichTextBox1
            ' A single tab stop at 130 pixels lines the descriptions up in one column, because
            ' addLine puts a tab between the option and its text; an option wider than 130 pixels
            ' runs past the stop and pushes its description out of line.
            .SelectionTabs = New Integer() {130}
            Call addLine("-rdb filename", "get database from reader and write it to file <filename> in CSV format")
            Call addLine("-wdb filename", "write CSV file <filename> as database to reader")

            ' The parameterless overload adds an empty line that separates one group of options
            ' from the next.
            Call addLine()
            Call addLine("-eid24631", "use EID format ISO 24631 (default)")
            Call addLine("-eidA15", "use EID format ASCII 15")
            Call addLine("-eidA16", "use EID format ASCII 16")
            Call addLine("-eidHEX", "use EID format HEX")
            Call addLine("-eidIL", "use EID format ISO long")
            Call addLine("-eidNLIS", "use EID format NLIS")

            Call addLine()
            Call addLine("-eject", "eject reader after processing commands")

            Call addLine()
            Call addLine("-q", "quiet: suppress messages except warnings and errors")

            Call addLine()
            Call addLine("-v", "show ABridge version")

            Call addLine()
            Call addLine("-o filename", "redirect output to <filename>")

            Call addLine()
            Call addLine("-gui", "show graphical user interface (all other parameters are ignored)")

            ' Once all the text is in, selecting everything gives every paragraph the same
            ' 15-pixel left indent in one step, and deselecting afterwards leaves no text shown as
            ' selected.
            With RichTextBox1
                .SelectAll()
                .SelectionIndent = 15
                .DeselectAll()
            End With
        End With
    End Sub

    ''' <summary>
    ''' Setting the selection font and colour before AppendText styles the text that is appended
    ''' next. The option takes LabelFontBold's font and lime colour, and the tab and description
    ''' take LabelFontNormal's font and colour. Both labels are hidden, so their look is set in the
    ''' designer.
    ''' </summary>
    Private Sub addLine(ByVal s1 As String, ByVal s2 As String)
        With RichTextBox1
            .SelectionFont = LabelFontBold.Font
            .SelectionColor = LabelFontBold.ForeColor
            .AppendText(s1)
            .SelectionFont = LabelFontNormal.Font
            .SelectionColor = LabelFontNormal.ForeColor
            .AppendText(vbTab)
            .AppendText(s2)
            .AppendText(vbCrLf)
        End With
    End Sub

    Private Sub addLine()
        RichTextBox1.AppendText(vbCrLf)
    End Sub

End Class
