' Declares three array-holding structures nested in Form1 and a standalone text-prompt dialog that
' builds its form in code, shows it modally and returns the edited text through a ByRef argument.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Estructuras"

    ''' <summary>
    ''' No field is allocated here, so each array stays Nothing until code assigns it.
    ''' </summary>
    Public Structure Inundacion
        Public Inunda_Grid As Single(,,)
        Public Tirante_Max As Single()
    End Structure

    ''' <summary>
    ''' These four arrays are independent, and nothing here keeps their lengths equal.
    ''' </summary>
    Public Structure Puntos
        Public X As Integer()
        Public Y As Integer()
        Public Lon As Single()
        Public Lat As Single()
    End Structure

    Public Structure Hidrograma
        Public Qp As Single(,)
        Public tp As Single(,)
        Public tr As Single(,)
    End Structure

#End Region 'Estructuras

End Class

Public Class InputClass

    ''' <summary>
    ''' value supplies the starting text and is always overwritten with the box contents, even on
    ''' Cancel, so callers must check the returned DialogResult.
    ''' </summary>
    Public Shared Function InputBox(ByVal title As String, ByVal promptText As String, ByRef value As String) As DialogResult
        Dim inputForm As New Form()
        Dim promptLabel As New Label()
        Dim inputTextBox As New TextBox()
        Dim buttonOk As New Button()
        Dim buttonCancel As New Button()

        inputTextBox.TextAlign = HorizontalAlignment.Right
        inputForm.Text = title
        promptLabel.Text = promptText
        inputTextBox.Text = value

        buttonOk.Text = "OK"
        buttonCancel.Text = "Cancel"
        buttonOk.DialogResult = DialogResult.OK
        buttonCancel.DialogResult = DialogResult.Cancel

        promptLabel.SetBounds(9, 20, 372, 13)
        inputTextBox.SetBounds(12, 36, 372, 20)
        buttonOk.SetBounds(228, 72, 75, 23)
        buttonCancel.SetBounds(309, 72, 75, 23)

        promptLabel.AutoSize = True
        inputTextBox.Anchor = inputTextBox.Anchor Or AnchorStyles.Right
        buttonOk.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        buttonCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right

        inputForm.ClientSize = New Size(396, 107)
        inputForm.Controls.AddRange(New Control() {promptLabel, inputTextBox, buttonOk, buttonCancel})
        ' Width follows the auto-sized label but never drops below 300, so a label ending at 120
        ' gives 300 and one ending at 450 gives 460; the right-anchored controls shift with it.
        inputForm.ClientSize = New Size(Math.Max(300, promptLabel.Right + 10), inputForm.ClientSize.Height)
        inputForm.FormBorderStyle = FormBorderStyle.FixedDialog
        inputForm.StartPosition = FormStartPosition.CenterScreen
        inputForm.MinimizeBox = False
        inputForm.MaximizeBox = False
        inputForm.AcceptButton = buttonOk
        inputForm.CancelButton = buttonCancel

        Dim result As DialogResult = inputForm.ShowDialog()
        value = inputTextBox.Text
        ' The text is read before disposing, since a form shown with ShowDialog is not disposed
        ' when it closes.
        inputForm.Dispose()
        Return result
    End Function

End Class
