''' <summary>
''' Settings dialog: the constructor loads stored values into the controls, and OK copies them back
''' into the shared modules and saves them. The three number boxes are disabled, so they only
''' display stored values. OK still parses those values back unchanged.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class SetupDialogForm

    Public Sub New()
        InitializeComponent()
        ' Must run before the controls are filled, because the lines below read the values it
        ' loads.
        CommonModule.ReadFile() 'read in current values
        ' The combo index is the port number minus one, so "3" selects index 2. Non-numeric text
        ' gives 0 and index -1, which clears the selection.
        Combo_COMPORT.SelectedIndex = CShort(Val(CommonModule.ComStr)) - 1

        MaxValTxt.Text = Convert.ToString(CodeModule.MaxVal)
        MaxIncTxt.Text = Convert.ToString(CodeModule.MaxInc)
        StepSizeTxt.Text = Convert.ToString(CodeModule.StepVal)
        MaxValTxt.Enabled = False
        MaxIncTxt.Enabled = False
        StepSizeTxt.Enabled = False
    End Sub

    Private Sub SetupDialogForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK 'the OK window
        ' Convert.ToInt32 throws on text that is not a whole number.
        CodeModule.MaxVal = Convert.ToInt32(MaxValTxt.Text)
        CodeModule.MaxInc = Convert.ToInt32(MaxIncTxt.Text)
        CodeModule.StepVal = Convert.ToInt32(StepSizeTxt.Text)

        ' With no port selected, the stored port is kept.
        If (Combo_COMPORT.SelectedItem IsNot Nothing) Then
            CommonModule.ComStr = Str(Combo_COMPORT.SelectedItem)
        End If
        ' Runs after every shared value is updated, so the file gets the complete new set.
        CommonModule.WriteFile()
        Me.Close() 'no end in dotnet
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ' Show the ASCOM web site using the default browser.
    Private Sub ShowAscomWebPage(ByVal sender As Object, ByVal e As EventArgs) Handles PictureBox1.Click, PictureBox1.DoubleClick
        Try
            System.Diagnostics.Process.Start("http://ascom-standards.org/")
        Catch noBrowser As System.ComponentModel.Win32Exception
            ' Only this error code shows a message. Any other Win32Exception is ignored silently.
            If (noBrowser.ErrorCode = -2147467259) Then
                MessageBox.Show(noBrowser.Message)
            End If
        Catch other As System.Exception
            MessageBox.Show(other.Message)
        End Try
    End Sub

    Private Sub Combo_COMPORT_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Combo_COMPORT.SelectedIndexChanged

    End Sub
End Class
