''' <summary>
''' On load, turns the secret, label and issuer fields, which must be set before the form shows,
''' into a one-time-password setup payload and draws it in picQR as a QR code at correction level Q,
''' eight pixels per module.
''' </summary>
Public Class frmQRDisplay
    Public MySecret As String
    Public MyLabel As String
    Public MyIssuer As String

    Private Sub frmQRDisplay_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim payload As New PayloadGenerator.OneTimePassword With {.Secret = MySecret, .Label = MyLabel, .Issuer = MyIssuer}
        Using generator As New QRCodeGenerator(), data = generator.CreateQrCode(payload.ToString(), QRCodeGenerator.ECCLevel.Q), code As New QRCode(data)
            picQR.Image = code.GetGraphic(8)
        End Using
    End Sub
End Class
