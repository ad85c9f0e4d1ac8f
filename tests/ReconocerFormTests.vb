' Each test opens ReconocerForm as a user or a caller does and works through its controls.
Public Class ReconocerFormTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own empty folder under the temp path, because xUnit builds a new instance
    ''' of this class for every test; Dispose deletes it with all its files and subfolders.
    ''' </summary>
    Private ReadOnly sCarpeta As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly myForm As New ReconocerForm()

    Public Sub New()
        Directory.CreateDirectory(sCarpeta)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        myForm.Dispose()
        Directory.Delete(sCarpeta, True)
    End Sub

#Region " Ayudas "
    ' A white image holding a Code 39 barcode for each value, one above the other; Nothing in
    ' an empty value leaves that place blank.
    Private Shared Function Codigos(ByVal ParamArray valores() As String) As Bitmap
        ' PureBarcode leaves out the text under the bars. Each value gets a 160-pixel band with
        ' its barcode drawn 20 pixels in, so three values give a 1400×480 image with barcodes at y
        ' 20, 180 and 340.
        Dim escritor As New ZXing.BarcodeWriter With {.Format = ZXing.BarcodeFormat.CODE_39,
            .Options = New ZXing.Common.EncodingOptions With {.Width = 1300, .Height = 120, .PureBarcode = True}}
        Dim imagen As New Bitmap(1400, 160 * valores.Length)
        Using g As Graphics = Graphics.FromImage(imagen)
            g.Clear(Color.White)
            For i As Integer = 0 To valores.Length - 1
                ' In Visual Basic, Nothing compares equal to "", so both leave their band white;
                ' Codigos("") gives a blank 1400×160 image.
                If valores(i) <> "" Then g.DrawImageUnscaled(escritor.Write(valores(i)), 20, 20 + 160 * i)
            Next
        End Using
        Return imagen
    End Function

    Private Sub Guardar(ByVal nombre As String, ByVal imagen As Image)
        ' Names such as "sub\d.png" need their subfolder first; CreateDirectory does nothing if
        ' the folder is already there.
        Directory.CreateDirectory(Path.GetDirectoryName(Path.Combine(sCarpeta, nombre)))
        imagen.Save(Path.Combine(sCarpeta, nombre), Imaging.ImageFormat.Png)
    End Sub

    Private Function Control(ByVal nombre As String) As Control
        ' The string indexer of ControlCollection looks only among the form's direct child
        ' controls and returns Nothing when no name matches.
        Return myForm.Controls(nombre)
    End Function

    ' Clicks "Cargar carpeta" and answers the folder dialog with OK or Cancel.
    Private Sub ElegirCarpeta(ByVal aceptar As Boolean)
        ' The folder dialog is modal, so PerformClick below does not return until it closes. The
        ' timer ticks inside the dialog's message loop, is stopped so it acts only once, and
        ' clicks a button on the first open form other than myForm.
        Dim reloj As New Timer With {.Interval = 200}
        AddHandler reloj.Tick, Sub()
                                   reloj.Stop()
                                   For Each dialogo As Form In Application.OpenForms
                                       If dialogo IsNot myForm Then
                                           CType(If(aceptar, dialogo.AcceptButton, dialogo.CancelButton), Button).PerformClick()
                                           Exit For
                                       End If
                                   Next
                               End Sub
        reloj.Start()
        CType(Control("uxbtnCargarCarpeta"), Button).PerformClick()
    End Sub

    Private Sub LeerCodigos()
        CType(Control("uxbtnLeerCodigos"), Button).PerformClick()
    End Sub

    ' Imagen, CodigoBarras and Fiabilidad of each grid row.
    Private Function Filas() As List(Of String)
        ' Cells are taken by position 2 to 4, so the grid's columns must keep the table's order.
        ' Empty cells join as nothing, so an image with no code reads "c.jpg||".
        Return (From fila As DataGridViewRow In CType(Control("uxgrd"), DataGridView).Rows
                Select String.Join("|", fila.Cells(2).Value, fila.Cells(3).Value, fila.Cells(4).Value)).ToList()
    End Function
#End Region

    <Fact()>
    Public Sub Load_DaSusColumnasALaTablaYLaEnlazaAlGrid()
        myForm.Show()

        Dim tabla As DataTable = myForm.DataTableCodigos
        Dim grid = CType(Control("uxgrd"), DataGridView)
        ' The column order is fixed, and Filas relies on it.
        Assert.Equal(New String() {"Numero", "RutaCompleta", "Imagen", "CodigoBarras", "Fiabilidad"},
                     From c As DataColumn In tabla.Columns Select c.ColumnName)
        Assert.Same(tabla, grid.DataSource)
        Assert.Equal(5, grid.Columns.Count)
        Assert.False(Control("uxbtnLeerCodigos").Enabled)
        Assert.True(CType(Control("uxchkSubCarpetas"), CheckBox).Checked)
        ' A row added to the table shows in the grid at once, through the binding.
        tabla.Rows.Add("1", "r", "a.png", "X1", "100%")
        Assert.Equal({"a.png|X1|100%"}, Filas())
    End Sub

    <Fact()>
    Public Sub CargarCarpeta_PoneLaCarpetaElegidaYHabilitaLaLectura()
        myForm.Show()
        Control("uxtxtDirectorio").Text = sCarpeta
        ElegirCarpeta(True)
        Assert.Equal(sCarpeta, Control("uxtxtDirectorio").Text)
        Assert.True(Control("uxbtnLeerCodigos").Enabled)

        ' With Cancel and an empty box, reading is turned off again.
        Control("uxtxtDirectorio").Text = ""
        ElegirCarpeta(False)
        Assert.False(Control("uxbtnLeerCodigos").Enabled)
    End Sub

    <Fact()>
    Public Sub LeerCodigos_UnaFilaPorCodigoConLasSubcarpetasPrimero()
        Guardar("a.png", Codigos("ABC-1"))
        Guardar("b.png", Codigos("UNO", "DOS"))
        Guardar("c.jpg", Codigos(""))
        ' No row comes from notas.txt. The five rows are a.png, two for b.png, c.jpg and
        ' sub\d.png.
        File.WriteAllText(Path.Combine(sCarpeta, "notas.txt"), "ABC")
        Guardar(Path.Combine("sub", "d.png"), Codigos("SUB"))
        myForm.Show()
        Control("uxtxtDirectorio").Text = sCarpeta
        ElegirCarpeta(True)

        LeerCodigos()
        Dim leidas = Filas()
        Assert.Equal("d.png|SUB|100%", leidas(0))
        Assert.Equal(5, leidas.Count)
        Assert.Contains("a.png|ABC-1|100%", leidas)
        Assert.Contains("c.jpg||", leidas)
        Dim uno = leidas.FindIndex(Function(f) f.StartsWith("b.png|UNO|"))
        ' DOS comes straight after UNO. Its confidence is only checked for form, since
        ' ReadBarcodes shares the reading lines between the two codes of b.png.
        Assert.Matches("^b\.png\|DOS\|\d+%$", leidas(uno + 1))

        ' Without subfolders, d.png drops out and four rows remain.
        CType(Control("uxchkSubCarpetas"), CheckBox).Checked = False
        LeerCodigos()
        Assert.Equal(4, Filas().Count)
        Assert.DoesNotContain("d.png|SUB|100%", Filas())
    End Sub

    <Fact()>
    Public Sub Ruta_SeLeeAlCargar()
        Guardar("a.png", Codigos("R-9"))
        ' Ruta is set before Show, so loading the form already reads the folder.
        myForm.Ruta = sCarpeta
        myForm.Show()
        Assert.Equal(sCarpeta, Control("uxtxtDirectorio").Text)
        Assert.Equal({"a.png|R-9|100%"}, Filas())
    End Sub

    <Fact()>
    Public Sub Escaner_CadaPaginaEscribeSuFila()
        ' The caller's table comes with three rows holding only Numero. The page files p0, p1 and
        ' p2 sort in that order and fill rows 0, 1 and 2.
        Dim tabla As New DataTable
        Dim girada As New Bitmap(1400, 1400)
        For Each columna In {"Numero", "RutaCompleta", "Imagen", "CodigoBarras", "Fiabilidad"}
            tabla.Columns.Add(columna)
        Next
        For i As Integer = 0 To 2
            tabla.Rows.Add(i.ToString)
        Next
        Guardar("p0.png", Codigos("123456789012345678", "12345"))
        Guardar("p1.png", Codigos(""))
        Using g As Graphics = Graphics.FromImage(girada)
            g.Clear(Color.White)
            g.TranslateTransform(700, 700)
            g.RotateTransform(45)
            ' The 1400×160 code image is centred on the point (700, 700) and turned 45°, so only
            ' the diagonal scan lines can read it.
            g.DrawImageUnscaled(Codigos("876543210987654321"), -700, -80)
        End Using
        Guardar("p2.png", girada)

        myForm.VSTwain = New Vintasoft.Twain.VSTwain(sCarpeta)
        myForm.NumeroImagenes = 2
        myForm.DataTableCodigos = tabla
        myForm.Show()

        ' p0 holds two codes. Its row has "2" in Imagen and the 18-digit code in CodigoBarras.
        Assert.Equal("2", tabla.Rows(0)("Imagen"))
        Assert.Equal("123456789012345678", tabla.Rows(0)("CodigoBarras"))
        Assert.Matches("^\d+%$", tabla.Rows(0)("Fiabilidad"))
        Assert.Equal({"0", "", "0%"}, {tabla.Rows(1)("Imagen"), tabla.Rows(1)("CodigoBarras"), tabla.Rows(1)("Fiabilidad")})
        Assert.Equal("876543210987654321", tabla.Rows(2)("CodigoBarras"))
    End Sub

    <Fact()>
    Public Sub Errores_UnaImagenQueNoAbreSeAnotaYSigue()
        Dim sLog As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Errores.log")
        ' The log file is deleted first, so the check below sees only this run's lines.
        File.Delete(sLog)
        File.WriteAllText(Path.Combine(sCarpeta, "roto.png"), "no es una imagen")
        Guardar("bueno.png", Codigos("OK-2"))
        myForm.Ruta = sCarpeta
        myForm.Show()

        ' Log writes the form's name between tabs. The broken file is logged and bueno.png still
        ' gets its row.
        Assert.Contains(vbTab & "ReconocerForm" & vbTab, File.ReadAllText(sLog))
        Assert.Contains("bueno.png|OK-2|100%", Filas())
    End Sub

End Class
