Namespace Comun.ControlUX

    Public Enum TipoAccesoDatosFormulario
        Modificacion
    End Enum

    'GalvaraFormModi20 Formulario base de la aplicación.
    Public Class GalvaraFormModi20
        Inherits Form

#Region " Métodos Públicos "
        Public Property AutoCubrir() As Boolean
        Public Property AutoGuardar() As Boolean
        Public Property TipoAccesoDatos() As TipoAccesoDatosFormulario
#End Region

    End Class

    Public Module Grids

        'CargaGrid Enlaza la tabla con el grid. Las columnas del diseñador muestran la tabla
        'por su DataPropertyName; el grid no añade columnas propias.
        Public Sub CargaGrid(ByVal tabla As DataTable, ByVal grid As DataGridView)
            grid.AutoGenerateColumns = False
            grid.DataSource = tabla
        End Sub

    End Module

End Namespace
