' Stand-in for the MessagingToolkit.Barcode library (QR code images): only what the TEF screen
' uses. The QR encoding is handed on to Debian's libqrencode (package libqrencode4,
' libqrencode.so.4); this class draws the modules it returns into an Image.
Imports System.Runtime.InteropServices

Namespace MessagingToolkit.Barcode
    Public Enum BarcodeFormat
        QRCode
    End Enum

    Public Class BarcodeEncoder
        Public Property CharacterSet As String = "UTF-8"
        Public Property ErrorCorrectionLevel As QRCode.Decoder.ErrorCorrectionLevel = QRCode.Decoder.ErrorCorrectionLevel.L
        Public Property ForeColor As Color = Color.Black
        Public Property BackColor As Color = Color.White
        ''' <summary>Blank modules around the symbol.</summary>
        Public Property QuietZone As Integer = 4
        Public Property Width As Integer = 200
        Public Property Height As Integer = 200
        ''' <summary>Blank pixels around the symbol and its quiet zone.</summary>
        Public Property MarginSize As Integer = 0

        <StructLayout(LayoutKind.Sequential)>
        Private Structure QRcodeNativo
            Public version As Integer
            Public width As Integer
            Public data As IntPtr
        End Structure

        <DllImport("libqrencode.so.4")>
        Private Shared Function QRcode_encodeString(byTexto As Byte(), byVersao As Integer, byNivel As Integer, byModo As Integer, byMaiusculas As Integer) As IntPtr
        End Function

        <DllImport("libqrencode.so.4")>
        Private Shared Sub QRcode_free(byQRCode As IntPtr)
        End Sub

        ''' <summary>
        ''' The modules of the QR code of byTexto, True for dark, indexed (row, column). The text
        ''' is encoded in CharacterSet and sent as 8-bit data, version chosen by the library.
        ''' </summary>
        Public Function Modulos(byTexto As String) As Boolean(,)
            Dim lBytes As Byte() = Text.Encoding.GetEncoding(CharacterSet).GetBytes(byTexto & Chr(0))
            Const QR_MODE_8 As Integer = 2
            Dim lPtr As IntPtr = QRcode_encodeString(lBytes, 0, CInt(ErrorCorrectionLevel), QR_MODE_8, 1)
            If lPtr = IntPtr.Zero Then Throw New ArgumentException("Texto não pode ser codificado em QR Code.")
            Try
                Dim lQR As QRcodeNativo = CType(Marshal.PtrToStructure(lPtr, GetType(QRcodeNativo)), QRcodeNativo)
                Dim lDados(lQR.width * lQR.width - 1) As Byte
                Marshal.Copy(lQR.data, lDados, 0, lDados.Length)
                Dim lModulos(lQR.width - 1, lQR.width - 1) As Boolean
                For y As Integer = 0 To lQR.width - 1
                    For x As Integer = 0 To lQR.width - 1
                        lModulos(y, x) = (lDados(y * lQR.width + x) And 1) = 1
                    Next
                Next
                Return lModulos
            Finally
                QRcode_free(lPtr)
            End Try
        End Function

        ''' <summary>
        ''' A Width x Height image with the symbol centred: whole pixels per module, the largest
        ''' that fits the symbol and its quiet zone inside the margin.
        ''' </summary>
        Public Function Encode(byFormato As BarcodeFormat, byTexto As String) As Image
            Dim lModulos As Boolean(,) = Modulos(byTexto)
            Dim lLado As Integer = lModulos.GetLength(0)
            Dim lTotal As Integer = lLado + 2 * QuietZone
            Dim lTamanho As Integer = Math.Max(1, (Math.Min(Width, Height) - 2 * MarginSize) \ lTotal)
            Dim lLeft As Integer = (Width - lTamanho * lTotal) \ 2 + QuietZone * lTamanho
            Dim lTop As Integer = (Height - lTamanho * lTotal) \ 2 + QuietZone * lTamanho
            Dim lImagem As New Bitmap(Width, Height)
            Using g As Graphics = Graphics.FromImage(lImagem), lFundo As New SolidBrush(BackColor), lTinta As New SolidBrush(ForeColor)
                g.FillRectangle(lFundo, 0, 0, Width, Height)
                For y As Integer = 0 To lLado - 1
                    For x As Integer = 0 To lLado - 1
                        If lModulos(y, x) Then g.FillRectangle(lTinta, lLeft + x * lTamanho, lTop + y * lTamanho, lTamanho, lTamanho)
                    Next
                Next
            End Using
            Return lImagem
        End Function
    End Class
End Namespace

Namespace MessagingToolkit.Barcode.QRCode.Decoder
    ''' <summary>Values as libqrencode numbers them (QR_ECLEVEL_L .. QR_ECLEVEL_H).</summary>
    Public Enum ErrorCorrectionLevel
        L = 0
        M = 1
        Q = 2
        H = 3
    End Enum
End Namespace
