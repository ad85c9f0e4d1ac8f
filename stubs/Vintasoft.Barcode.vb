' Stand-in for Vintasoft.Barcode, the commercial barcode recognition library, which no package
' registry serves. It holds only the members that ReconocerForm uses and hands the decoding of
' Code 39 on to the NuGet package ZXing.Net.
Namespace Vintasoft.Barcode

    <Flags()> Public Enum BarcodeType
        Code39 = 1
    End Enum

    <Flags()> Public Enum ScanDirection
        LeftToRight = 1
        RightToLeft = 2
        TopToBottom = 4
        BottomToTop = 8
        Angle45and135 = 16
    End Enum

    Public Enum ThresholdMode
        Automatic
    End Enum

    Public Interface IBarcodeInfo
        ReadOnly Property Value() As String
        ' 0 to 100.
        ReadOnly Property Confidence() As Double
    End Interface

    Public Class ReaderSettings
        Public Property ScanBarcodeTypes As BarcodeType = BarcodeType.Code39
        Public Property ScanDirection As ScanDirection = ScanDirection.LeftToRight
        Public Property UseCode39ExtendedDecodeTable As Boolean
        ' True: the barcode needs no check digit.
        Public Property OptionalCheckSum As Boolean = True
        ' Every Nth line is scanned.
        Public Property ScanInterval As Integer = 1
        Public Property MaxBarcodes As Integer = 32
        Public Property MinConfidence As Integer
        Public Property InvertImageColors As Boolean

        ' These tune the insides of the real engine (thresholds, noise removal, 2D search,
        ' threads). They are kept as plain settings: ZXing.Net has nothing they would act on.
        Public Property Threshold1D As Integer
        Public Property Threshold2D As Integer
        Public Property ThresholdMode As ThresholdMode
        Public Property ThresholdIterations As Integer
        Public Property RemovePeas As Boolean
        Public Property SearchDistortedDataMatrixBarcodes As Boolean
        Public Property SearchDistortedQRBarcodes As Boolean
        Public Property MaximalThreadsCount As Integer
    End Class

    Public Class BarcodeReader

        Private Class BarcodeInfo
            Implements IBarcodeInfo

            Private ReadOnly sValor As String
            Private ReadOnly dConfianza As Double

            Public Sub New(ByVal valor As String, ByVal confianza As Double)
                sValor = valor
                dConfianza = confianza
            End Sub

            Public ReadOnly Property Value() As String Implements IBarcodeInfo.Value
                Get
                    Return sValor
                End Get
            End Property

            Public ReadOnly Property Confidence() As Double Implements IBarcodeInfo.Confidence
                Get
                    Return dConfianza
                End Get
            End Property
        End Class

        Public ReadOnly Property Settings As New ReaderSettings

        ' Scans every ScanInterval-th line in each direction asked for with ZXing's Code 39 row
        ' decoder. A value's confidence is the share, in percent, of the lines that read a Code 39
        ' value and read this one. Values come in the order they were first read.
        Public Function ReadBarcodes(ByVal image As Image) As IBarcodeInfo()
            Dim valores As New List(Of String)
            Dim lecturas As New Dictionary(Of String, Integer)
            Dim lineas As Integer = 0
            Dim vueltas() As ScanDirection = {ScanDirection.LeftToRight, ScanDirection.TopToBottom, ScanDirection.RightToLeft, ScanDirection.BottomToTop}
            Dim lector As New ZXing.OneD.Code39Reader(Not Settings.OptionalCheckSum, Settings.UseCode39ExtendedDecodeTable)
            Dim recta, diagonal As ZXing.LuminanceSource

            If (Settings.ScanBarcodeTypes And BarcodeType.Code39) = 0 Then Return New IBarcodeInfo() {}
            Using imagen As New Bitmap(image)
                recta = Fuente(imagen)
                diagonal = Nothing
                If (Settings.ScanDirection And ScanDirection.Angle45and135) <> 0 Then
                    Using girada As Bitmap = Girar45(imagen)
                        diagonal = Fuente(girada)
                    End Using
                End If
            End Using

            ' Each quarter turn counterclockwise brings the next direction onto the rows; the
            ' image turned 45° gives the lines at 45° and 135°, both ways.
            For k As Integer = 0 To 3
                If k > 0 Then
                    recta = recta.rotateCounterClockwise()
                    If diagonal IsNot Nothing Then diagonal = diagonal.rotateCounterClockwise()
                End If
                If (Settings.ScanDirection And vueltas(k)) <> 0 Then LeerLineas(recta, lector, valores, lecturas, lineas)
                If diagonal IsNot Nothing Then LeerLineas(diagonal, lector, valores, lecturas, lineas)
            Next

            Return (From v In valores
                    Let confianza = 100.0 * lecturas(v) / lineas
                    Where confianza >= Settings.MinConfidence
                    Select CType(New BarcodeInfo(v, confianza), IBarcodeInfo)).Take(Settings.MaxBarcodes).ToArray()
        End Function

        Private Function Fuente(ByVal imagen As Bitmap) As ZXing.LuminanceSource
            Dim luminancias As ZXing.LuminanceSource = New ZXing.BitmapLuminanceSource(imagen)
            If Settings.InvertImageColors Then luminancias = luminancias.invert()
            Return luminancias
        End Function

        Private Sub LeerLineas(ByVal luminancias As ZXing.LuminanceSource, ByVal lector As ZXing.OneD.Code39Reader, ByVal valores As List(Of String), ByVal lecturas As Dictionary(Of String, Integer), ByRef lineas As Integer)
            Dim binarizador As New ZXing.Common.GlobalHistogramBinarizer(luminancias)
            Dim fila As ZXing.Common.BitArray
            Dim resultado As ZXing.Result
            For y As Integer = 0 To luminancias.Height - 1 Step Settings.ScanInterval
                fila = binarizador.getBlackRow(y, Nothing)
                If fila Is Nothing Then Continue For
                resultado = lector.decodeRow(y, fila, Nothing)
                If resultado Is Nothing Then Continue For
                lineas += 1
                If Not lecturas.ContainsKey(resultado.Text) Then
                    valores.Add(resultado.Text)
                    lecturas(resultado.Text) = 0
                End If
                lecturas(resultado.Text) += 1
            Next
        End Sub

        ' The image turned 45° counterclockwise on a white square that holds all of it.
        Private Shared Function Girar45(ByVal imagen As Bitmap) As Bitmap
            Dim lado As Integer = CInt(Math.Ceiling((imagen.Width + imagen.Height) / Math.Sqrt(2)))
            Dim girada As New Bitmap(lado, lado)
            Using g As Graphics = Graphics.FromImage(girada)
                g.Clear(Color.White)
                g.TranslateTransform(lado / 2.0F, lado / 2.0F)
                g.RotateTransform(-45)
                g.DrawImage(imagen, -imagen.Width / 2.0F, -imagen.Height / 2.0F, imagen.Width, imagen.Height)
            End Using
            Return girada
        End Function

    End Class

End Namespace
