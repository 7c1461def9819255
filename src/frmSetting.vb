' Lets the user view and change the saved printer choice and COM port. The caller must assign
' strSetPrinter and strSetPort before the form loads, because Load reads both fields. Load checks
' them and fills the controls, and any bad value ends the application. The Set button reads the
' setup file again through m_objSetupInfo, writes the new selection to it, and exits the
' application on success.
Imports System.xml
imports System
Public Class frmSetting
    Private sPrinter As String
    Private sPort As String
    ''' <summary>
    ''' Used only by btnSet_Click to read and rewrite the setup file.
    ''' </summary>
    Private m_objSetupInfo As New IdentificationTag.clsSetupInfo

    '/***************************************=========================
    '* Function   : strSetPrinter‚ÌÚğ‰
    '* 
    '* Parameters : none           
    '***************************************=========================*/
    Public WriteOnly Property strSetPrinter()
        Set(ByVal Value)
            sPrinter = Value
        End Set
    End Property

    '/***************************************=========================
    '* Function   : strSetPort‚ÌÚğ‰
    '* 
    '* Parameters : none           
    '***************************************=========================*/
    Public WriteOnly Property strSetPort()
        Set(ByVal Value)
            sPort = Value
        End Set
    End Property

    '/***************************************=========================
    '* Function   : frmSetting_Load
    '* 
    '* Callers    : Visual Studio.NET  
    '* Parameters : ByVal sender As System.Object  
    '              : ByVal e As System.EventArgs    
    '***************************************=========================*/
    Private Sub frmSetting_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' AndAlso makes sure the numeric comparisons run only on numeric text. The range 0 to 3
        ' matches the four entries added below, so the value can be used directly as
        ' SelectedIndex; for example, "2" selects the third printer.
        If IsNumeric(sPrinter) AndAlso (sPrinter >= 0 And sPrinter <= 3) Then
            ' Clearing first means indexes 0 to 3 map exactly to the four printers added here.
            cmbSelectPrinter.Items.Clear()
            cmbSelectPrinter.Items.Add("DaVinci（新盛インダストリーズ）")
            cmbSelectPrinter.Items.Add("B-EP2DL（東芝TEC）")
            cmbSelectPrinter.Items.Add("Petit Lapin[PT200e-B1]（SATO）")
            cmbSelectPrinter.Items.Add("BL-112ⅡBT（三栄電機）")
            cmbSelectPrinter.SelectedIndex = sPrinter
            lblSelectedPrinter.Text = cmbSelectPrinter.SelectedItem
        Else

            MessageBox.Show("設定ファイルが異常です。設定ファイル等を見直して下さい。" & vbCr & "本プログラムは終了します。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Stop, MessageBoxDefaultButton.Button1)
            Application.Exit()
            ' Application.Exit returns to the caller, so this exit keeps the port check below from
            ' running after the error.
            Exit Sub
        End If

        ' Only the form "COMn" with a single digit n from 1 to 9 is accepted. For example, "COM3"
        ' has length 4, Remove(0, 3) gives "3", and index 2 is selected. "COM10" fails the length
        ' check.
        If sPort.Length = 4 Then
            If (sPort.StartsWith("COM")) Then
                If IsNumeric(sPort.Remove(0, 3)) AndAlso ((sPort.Remove(0, 3) >= 1) And (sPort.Remove(0, 3) <= 9)) Then
                    lblCOMPortSetting.Text = sPort
                    ' This relies on the port combo listing port 1 at index 0.
                    cmbCOMPortSelect.SelectedIndex = sPort.Remove(0, 3) - 1
                Else
                    MessageBox.Show("設定ファイルが異常です。設定ファイル等を見直して下さい。" & vbCr & "本プログラムは終了します。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Stop, MessageBoxDefaultButton.Button1)
                    Application.Exit()

                End If

            Else
                MessageBox.Show("設定ファイルが異常です。設定ファイル等を見直して下さい。" & vbCr & "本プログラムは終了します。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Stop, MessageBoxDefaultButton.Button1)
                Application.Exit()
            End If
        Else
            MessageBox.Show("設定ファイルが異常です。設定ファイル等を見直して下さい。" & vbCr & "本プログラムは終了します。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Stop, MessageBoxDefaultButton.Button1)
            Application.Exit()
        End If
    End Sub

    '/***************************************=========================
    '* Function   : btnCancel_Click
    '* 
    '* Callers    : Visual Studio.NET  
    '* Parameters : ByVal sender As System.Object  
    '              : ByVal e As System.EventArgs    
    '***************************************=========================*/
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Closes without touching the setup file.
        Me.Close()
    End Sub

    '/***************************************=========================
    '* Function   : btnSet_Click
    '* 
    '* Callers    : Visual Studio.NET
    '*            : Click event 
    '* Parameters : ByVal sender As System.Object  
    '              : ByVal e As System.EventArgs   
    '***************************************=========================*/
    Private Sub btnSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSet.Click
        Dim lngResult As Integer = 0
        Dim objMsg As New IdentificationTag.clsMsg
        ' Both parts come from clsCommon constants, which is what lets this be a Const.
        Const strfilename = IdentificationTag.clsCommon.DEF_APP_FOLDER & "\" & IdentificationTag.clsCommon.DEF_SETUP_FILE_NAME

        'Setup Info readˆ—
        lngResult = m_objSetupInfo.LoadSetupInfoData(strfilename, objMsg)
        If lngResult <> 0 Then
            MessageBox.Show("設定ファイルが読込めません。設定ファイル等を見直して下さい。" & vbCr & "本プログラムは終了します。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Stop, MessageBoxDefaultButton.Button1)
            Application.Exit()
            Exit Sub
        End If

        ' The printer is saved as the selected index in text form, the same 0 to 3 value that Load
        ' checks. The port is saved as the text of the selected item.
        lngResult = m_objSetupInfo.ChangeSetupInfo(strfilename, cmbSelectPrinter.SelectedIndex.ToString, cmbCOMPortSelect.SelectedItem.ToString, objMsg)

        If lngResult <> 0 Then
            MessageBox.Show("設定ファイルの変更が異常終了しました。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Stop, MessageBoxDefaultButton.Button1)
            ' On failure the form stays open, so the user can try again or cancel.
            Exit Sub
        Else
            MessageBox.Show("設定ファイルの変更が正常に終了しました。" & vbCr & "本プログラムは終了します。", "正常終了", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
            ' After a successful change the application ends, so the new settings are read on the
            ' next start.
            Application.Exit()
            Exit Sub
        End If


    End Sub
End Class
