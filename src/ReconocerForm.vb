' This form reads Code39 barcodes and lists them in a grid backed by a DataTable. Images come
' either from the files in a chosen folder, optionally including its subfolders, or from images
' held by a VSTwain component and selected by index. On load, the table is given its columns if it
' has no rows and is bound to the grid. A folder scan runs if Ruta is set, and the VSTwain images
' are read if NumeroImagenes is above -1. Folder scanning adds rows, while the VSTwain path
' overwrites rows already present at each image index.
Imports Recursos
Imports Recursos.Comun.ControlUX


Public Class ReconocerForm


#Region " Miembros privados "
    Private sRuta As String
    '-1 No existen imagenes para cargar
    Private lNumeroImagenes As Long = -1

    ''' <summary>
    ''' Supplies images by index to LeerCodigosBarraImagen. It must be assigned through the VSTwain
    ''' property before load when NumeroImagenes is set; otherwise every read fails and is logged.
    ''' </summary>
    Private WithEvents myVSTwain As Vintasoft.Twain.VSTwain
    ''' <summary>
    ''' Rows are filled by position using the grid columns' Index values, so the grid's column order
    ''' has to match this table's column order.
    ''' </summary>
    Private myDataTableCodigos As New DataTable
#End Region


#Region " Constructores "

#End Region

#Region " Métodos Públicos "
    Public Property NumeroImagenes() As Long
        Get
            Return lNumeroImagenes
        End Get
        Set(ByVal value As Long)
            lNumeroImagenes = value
        End Set
    End Property

    Public Property Ruta() As String
        Get
            Return sRuta
        End Get
        Set(ByVal value As String)
            sRuta = value
        End Set
    End Property

    Public Property VSTwain() As Vintasoft.Twain.VSTwain
        Get
            Return Me.myVSTwain
        End Get
        Set(ByVal value As Vintasoft.Twain.VSTwain)
            Me.myVSTwain = value
        End Set
    End Property

    Public Property DataTableCodigos() As DataTable
        Get
            Return Me.myDataTableCodigos
        End Get
        Set(ByVal value As DataTable)
            Me.myDataTableCodigos = value
        End Set
    End Property
#End Region

#Region " Métodos Privados "

    Private Sub ReconocerForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' A table supplied through DataTableCodigos that already has rows is assumed to carry
            ' its own schema, so columns are added only to a table with no rows.
            If Me.myDataTableCodigos.Rows.Count = 0 Then
                Me.myDataTableCodigos.Columns.Add("Numero")
                Me.myDataTableCodigos.Columns.Add("RutaCompleta")
                Me.myDataTableCodigos.Columns.Add("Imagen")
                Me.myDataTableCodigos.Columns.Add("CodigoBarras")
                Me.myDataTableCodigos.Columns.Add("Fiabilidad")
            End If

            Recursos.Comun.ControlUX.CargaGrid(Me.myDataTableCodigos, Me.uxgrd)
            ' The click handler is called directly with Nothing arguments, which it never reads.
            ' Both this folder scan and the VSTwain pass below can run during the same load.
            If Me.sRuta <> "" Then
                Me.uxtxtDirectorio.Text = Me.sRuta
                Me.readBarcodesButton_Click(Nothing, Nothing)
            End If
            If Me.lNumeroImagenes > -1 Then
                Me.RecorrerImagenes()
            End If

        Catch ex As System.Exception
            Recursos.Comun.ControlErrores.Log(ex, Me)
        End Try
    End Sub 'ReconocerForm_Load
    Private Sub buttonLoadFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uxbtnCargarCarpeta.Click
        Try
            ' Opening the dialog at the current text lets the user start from the last folder. If
            ' the user cancels, SelectedPath keeps that earlier value.
            Me.FolderBrowserDialog1.SelectedPath = Me.uxtxtDirectorio.Text
            Me.FolderBrowserDialog1.ShowNewFolderButton = False
            Me.FolderBrowserDialog1.ShowDialog()
            If Me.FolderBrowserDialog1.SelectedPath <> "" Then
                Me.uxtxtDirectorio.Text = Me.FolderBrowserDialog1.SelectedPath
                Me.uxbtnLeerCodigos.Enabled = True
            Else
                Me.uxbtnLeerCodigos.Enabled = False
            End If
        Catch ex As System.Exception
            Recursos.Comun.ControlErrores.Log(ex, Me)
        End Try
    End Sub 'buttonLoadFolder_Click

    Private Sub readBarcodesButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uxbtnLeerCodigos.Click
        Try
            ' Earlier results are cleared so that a new scan replaces them instead of adding to
            ' them.
            If Me.uxgrd.Rows.Count > 0 Then
                Me.myDataTableCodigos.Rows.Clear()
            End If
            ListarImagenesRecursivo(Me.uxtxtDirectorio.Text, Me.uxchkSubCarpetas.Checked)
        Catch ex As System.Exception
            Recursos.Comun.ControlErrores.Log(ex, Me)
        End Try

    End Sub 'readBarcodesButton_Click

    Private Sub RecorrerImagenes()
        Dim i As Long

        Try
            ' The Long counter is passed to an Integer parameter, so indexes must fit in Integer
            ' range.
            For i = 0 To lNumeroImagenes
                Me.LeerCodigosBarraImagen(i)
            Next i
        Catch ex As System.Exception
            Recursos.Comun.ControlErrores.Log(ex, Me)
        End Try
    End Sub
    Private Sub LeerCodigosBarraImagen(ByVal idImagen As Integer)
        Dim infos As Vintasoft.Barcode.IBarcodeInfo()
        Dim barcodeReader As New Vintasoft.Barcode.BarcodeReader()
        Try
            barcodeReader.Settings.ScanBarcodeTypes = Vintasoft.Barcode.BarcodeType.Code39
            ' Unlike the file-based reader, this one also scans at 45 and 135 degrees.
            barcodeReader.Settings.ScanDirection = Vintasoft.Barcode.ScanDirection.LeftToRight Or Vintasoft.Barcode.ScanDirection.RightToLeft Or Vintasoft.Barcode.ScanDirection.TopToBottom Or Vintasoft.Barcode.ScanDirection.BottomToTop Or Vintasoft.Barcode.ScanDirection.Angle45and135
            barcodeReader.Settings.UseCode39ExtendedDecodeTable = False
            barcodeReader.Settings.OptionalCheckSum = True
            barcodeReader.Settings.SearchDistortedDataMatrixBarcodes = False
            barcodeReader.Settings.SearchDistortedQRBarcodes = False
            barcodeReader.Settings.MaxBarcodes = 32
            barcodeReader.Settings.MaximalThreadsCount = 2
            barcodeReader.Settings.Threshold1D = 500
            barcodeReader.Settings.Threshold2D = 600
            barcodeReader.Settings.ScanInterval = 5
            barcodeReader.Settings.RemovePeas = True
            barcodeReader.Settings.InvertImageColors = False
            barcodeReader.Settings.MinConfidence = 1
            barcodeReader.Settings.ThresholdIterations = 1
            barcodeReader.Settings.ThresholdMode = CType(0, Vintasoft.Barcode.ThresholdMode)

            ' The empty string and 0 passed here make the best value start empty, with a required
            ' confidence of 0.
            infos = barcodeReader.ReadBarcodes(Me.myVSTwain.GetImage(idImagen))
            Me.InfoEscaneo(infos, "", 0, idImagen)
        Catch ex As System.Exception
            Recursos.Comun.ControlErrores.Log(ex, Me)
        End Try
    End Sub

    ''' <summary>
    ''' Picks one barcode per image and stores it in the existing row at IdImagen. For example, the
    ''' results "123" at 90, an 18-digit code at 70 and the same code at 80 give these outcomes. The
    ''' first is rejected for its length, the second is accepted because 70 &gt;= 0, and the third
    ''' is rejected because it equals the current value. The row then shows the code at 70%, with 3
    ''' in the image column.
    ''' </summary>
    Private Sub InfoEscaneo(ByVal info() As Vintasoft.Barcode.IBarcodeInfo, ByRef valor As String, ByRef fiabilidad As Integer, ByVal IdImagen As Integer)
        Dim i, iConfiabilidad As Integer
        Dim sValor As String = ""
        Dim iRepetido As Integer = 0
        Try
            For i = 0 To info.Length - 1
                GetShortInfoEscaneo(i, info(i), sValor, iConfiabilidad)
                ' A candidate must have at least the best confidence so far and exactly 18
                ' characters, pass IsNumeric, and differ from the value already chosen.
                If iConfiabilidad >= fiabilidad AndAlso Len(sValor) = 18 AndAlso IsNumeric(sValor) AndAlso sValor <> valor Then
                    valor = sValor
                    fiabilidad = iConfiabilidad
                End If
            Next
            ' With no barcodes the loop never runs, so the row gets an empty value and 0%.
            If info.Length = 0 Then
                valor = ""
                fiabilidad = 0
            End If
            ' After a For loop, i equals the upper bound plus one, so this stores the number of
            ' barcodes found: 0 when there are none.
            Me.myDataTableCodigos.Rows(IdImagen).Item(Me.uxColumnImagen.Index) = i
            Me.myDataTableCodigos.Rows(IdImagen).Item(Me.uxColumnValor.Index) = valor
            Me.myDataTableCodigos.Rows(IdImagen).Item(Me.uxColumnFiabilidad.Index) = fiabilidad & "%"
        Catch ex As System.Exception
            Recursos.Comun.ControlErrores.Log(ex, Me)
        End Try
    End Sub

    Private Sub GetShortInfoEscaneo(ByVal n As Integer, ByVal info As Vintasoft.Barcode.IBarcodeInfo, ByRef valor As String, ByRef fiabilidad As Integer)
        Try
            valor = info.Value
            ' Math.Round sends halves to the even neighbour, so a confidence of 72.5 is stored as
            ' 72.
            fiabilidad = CInt(Math.Round(info.Confidence))
        Catch ex As System.Exception
            Recursos.Comun.ControlErrores.Log(ex, Me)
        End Try
    End Sub
    'ListarImagenesRecursivo Recorre las imágenes existentes en el directorio "directorio"
    'y lee sus códigos de barras. Si la opcion recursivo se ha activado, también
    'procesa el contenido de los subdirectorios.

    Private Sub ListarImagenesRecursivo(ByVal directorio As String, ByVal recursivo As Boolean)
        Dim sSubDirs() As String
        Dim i As Integer
        Dim sArchivos() As String
        Dim fi As System.IO.FileInfo
        Dim j As Integer

        ' Each step catches and logs its own errors. A failing file or subfolder therefore stops
        ' only that item, and the parent folder keeps going.
        Try

            'Asegurarse de que la ruta termine con "\"
            If Not directorio.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString) Then
                directorio = directorio & System.IO.Path.DirectorySeparatorChar
            End If

            'Si debe procesar subdirectorios....
            If recursivo Then
                'Ir recorriendo los subdirectorios de este directorio.
                sSubDirs = System.IO.Directory.GetDirectories(directorio)
                ' Subfolders are handled before this folder's own files, so their rows appear
                ' first in the grid.
                For i = 0 To sSubDirs.GetUpperBound(0)
                    'listar el siguiente subdirectorio de forma recursiva.
                    Me.ListarImagenesRecursivo(sSubDirs(i), recursivo)
                Next i
            End If

            'Si este directorio contiene archivos imagen...
            sArchivos = System.IO.Directory.GetFiles(directorio)
            For j = 0 To sArchivos.Length - 1
                fi = My.Computer.FileSystem.GetFileInfo(sArchivos(j))
                ' The empty-extension check is needed because InStr with an empty search string
                ' returns 1, which would match every file. The test is a substring search of the
                ' list, so any lowercase extension found inside it counts.
                If fi.Extension <> "" AndAlso InStr(".bmp,.jpg,.jpeg,.jpe,.jfif,.tif,.tiff,.png,.gif,.tga", LCase(fi.Extension)) > 0 Then
                    Me.LeerCodigosBarra(sArchivos(j), fi.Name)
                End If
            Next j
        Catch ex As System.Exception
            Recursos.Comun.ControlErrores.Log(ex, Me)
        End Try

    End Sub

    ''' <summary>
    ''' Reads one image file and adds one row for each barcode found. If none is found, it adds one
    ''' row holding only the file name. The reader settings match LeerCodigosBarraImagen except for
    ''' the diagonal scan.
    ''' </summary>
    Private Sub LeerCodigosBarra(ByVal ruta As String, ByVal nombre As String)
        Dim infos As Vintasoft.Barcode.IBarcodeInfo()
        Dim barcodeReader As New Vintasoft.Barcode.BarcodeReader()
        Try
            barcodeReader.Settings.ScanBarcodeTypes = Vintasoft.Barcode.BarcodeType.Code39
            barcodeReader.Settings.ScanDirection = Vintasoft.Barcode.ScanDirection.LeftToRight Or Vintasoft.Barcode.ScanDirection.RightToLeft Or Vintasoft.Barcode.ScanDirection.TopToBottom Or Vintasoft.Barcode.ScanDirection.BottomToTop
            barcodeReader.Settings.UseCode39ExtendedDecodeTable = False
            barcodeReader.Settings.OptionalCheckSum = True
            barcodeReader.Settings.SearchDistortedDataMatrixBarcodes = False
            barcodeReader.Settings.SearchDistortedQRBarcodes = False
            barcodeReader.Settings.MaxBarcodes = 32
            barcodeReader.Settings.MaximalThreadsCount = 2
            barcodeReader.Settings.Threshold1D = 500
            barcodeReader.Settings.Threshold2D = 600
            barcodeReader.Settings.ScanInterval = 5
            barcodeReader.Settings.RemovePeas = True
            barcodeReader.Settings.InvertImageColors = False
            barcodeReader.Settings.MinConfidence = 1
            barcodeReader.Settings.ThresholdIterations = 1
            barcodeReader.Settings.ThresholdMode = CType(0, Vintasoft.Barcode.ThresholdMode)
            ' Disposing the image right after reading releases the file before any rows are added.
            Using imagen As System.Drawing.Image = System.Drawing.Image.FromFile(ruta)
                infos = barcodeReader.ReadBarcodes(imagen)
            End Using
            Dim i As Integer
            For i = 0 To infos.Length - 1
                Me.GetShortInfo(i, infos(i), nombre)
            Next
            If infos.Length = 0 Then
                Me.FilaVacia(nombre)
            End If
        Catch ex As System.Exception
            Recursos.Comun.ControlErrores.Log(ex, Me)
        End Try

    End Sub
    ''' <summary>
    ''' Unlike InfoEscaneo, this keeps every barcode with no length or numeric filter. It fills only
    ''' the image, value and confidence cells, with the rounded confidence followed by "%".
    ''' </summary>
    Private Sub GetShortInfo(ByVal n As Integer, ByVal info As Vintasoft.Barcode.IBarcodeInfo, ByVal nombre As String)
        Dim drNueva As DataRow = Me.myDataTableCodigos.NewRow
        Try
            drNueva(Me.uxColumnImagen.Index) = nombre
            drNueva(Me.uxColumnValor.Index) = info.Value
            drNueva(Me.uxColumnFiabilidad.Index) = Math.Round(info.Confidence) & "%"
            Me.myDataTableCodigos.Rows.Add(drNueva)
        Catch ex As System.Exception
            Recursos.Comun.ControlErrores.Log(ex, Me)
        End Try
    End Sub
    ''' <summary>
    ''' Files without readable barcodes still get a row, so every scanned image shows up in the
    ''' grid.
    ''' </summary>
    Private Sub FilaVacia(ByVal nombre As String)
        Dim drNueva As DataRow = Me.myDataTableCodigos.NewRow
        Try
            drNueva(Me.uxColumnImagen.Index) = nombre
            Me.myDataTableCodigos.Rows.Add(drNueva)
        Catch ex As System.Exception
            Recursos.Comun.ControlErrores.Log(ex, Me)
        End Try
    End Sub

#End Region

End Class
