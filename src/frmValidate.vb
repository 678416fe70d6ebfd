''' <summary>
''' Checks the typed code against a TOTP built from the Base32 secret in MySecret, allowing the
''' network-delay window of neighbouring time steps, and closes with OK on a match, otherwise Abort.
''' </summary>
Public Class frmValidate
    Public MySecret As String

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Dim totp As New Totp(Base32Encoding.ToBytes(MySecret))
        Dim timeStepMatched As Long
        If totp.VerifyTotp(txtCode.Text, timeStepMatched, VerificationWindow.RfcSpecifiedNetworkDelay) Then
            DialogResult = DialogResult.OK
        Else
            DialogResult = DialogResult.Abort
        End If
    End Sub
End Class
