' Stand-in for ThoughtWorks.QRCode's QRCodeEncoder (not served by any registry): the members
' Barcode.vb uses, encoding for real through QRCoder.
Imports System.Drawing
Imports QRCoder

Namespace ThoughtWorks.QRCode.Codec
    Public Class QRCodeEncoder
        Public Enum ERROR_CORRECTION
            L
            M
            Q
            H
        End Enum

        Public Enum ENCODE_MODE
            ALPHA_NUMERIC
            NUMERIC
            [BYTE]
        End Enum

        ''' <summary>
        ''' Encode never reads this property, so QRCoder picks the mode itself, unlike ThoughtWorks,
        ''' which encodes the text in the mode set here.
        ''' </summary>
        Public Property QRCodeEncodeMode As ENCODE_MODE = ENCODE_MODE.BYTE
        Public Property QRCodeErrorCorrect As ERROR_CORRECTION = ERROR_CORRECTION.M
        ' 0 lets the encoder choose the smallest version that holds the text.
        Public Property QRCodeVersion As Integer = 0
        Public Property QRCodeScale As Integer = 4
        Public Property QRCodeBackgroundColor As Color = Color.White
        Public Property QRCodeForegroundColor As Color = Color.Black

        Public Function Encode(content As String, encoding As System.Text.Encoding) As Bitmap
            Dim level As QRCodeGenerator.ECCLevel = CType([Enum].Parse(GetType(QRCodeGenerator.ECCLevel), QRCodeErrorCorrect.ToString()), QRCodeGenerator.ECCLevel)
            Dim version As Integer = If(QRCodeVersion > 0, QRCodeVersion, -1)
            Using generator As New QRCodeGenerator()
                Using data As QRCodeData = generator.CreateQrCode(content, level, encoding Is System.Text.Encoding.UTF8, False, QRCodeGenerator.EciMode.Default, version)
                    Using code As New QRCoder.QRCode(data)
                        Return code.GetGraphic(QRCodeScale, QRCodeForegroundColor, QRCodeBackgroundColor, False)
                    End Using
                End Using
            End Using
        End Function
    End Class
End Namespace
