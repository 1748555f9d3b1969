''' <summary>
''' Checks a typed key code against the value GetKey produces from the serial number on frmMain,
''' sets KeyInvalid to 0 on a match or 1 on cancel and then closes; a mismatch or non-numeric entry
''' is passed to Errorhandler and the form stays open.
''' </summary>
Friend Class frmCodeKey
    Inherits System.Windows.Forms.Form

    Private Sub cmd_Cancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmd_Cancel.Click

        KeyInvalid = 1
        Me.Close()

    End Sub

    Private Sub cmd_OK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmd_OK.Click

        'Return code generated from code entered into ComFig
        Dim Code As Integer
        Dim ErrNum As Short
        Dim ErrStr As String

        If IsNumeric(Trim$(txtKeyCode.Text)) Then
            Code = CInt(frmMain.txtSerialNo.Text)
            Call GetKey(Code, CodeResult)
            ' Both sides are trimmed and compared as text, so leading or trailing spaces in the
            ' entry don't cause a mismatch.
            If Trim$(CStr(CodeResult)) <> Trim$(txtKeyCode.Text) Then

                ErrNum = 37
                ErrStr = ""
                Call Errorhandler(ErrNum, ErrStr)
                ' The wrong entry is cleared so the user can try again.
                txtKeyCode.Text = ""

            Else
                KeyInvalid = 0
                Me.Close()
            End If
        Else
            ErrNum = 9
            ErrStr = ""
            Call Errorhandler(ErrNum, ErrStr)
        End If

    End Sub

    Private Sub frmCodeKey_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize

        ' Each resize puts focus back in the code box.
        txtKeyCode.Focus()

    End Sub

End Class
