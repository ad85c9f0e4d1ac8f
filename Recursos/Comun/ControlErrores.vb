Namespace Comun

    Public Module ControlErrores

        'Log Añade el error (fecha y hora, nombre del formulario y mensaje) al fichero
        'Errores.log de la carpeta del programa, y deja seguir el trabajo.
        Public Sub Log(ByVal ex As System.Exception, ByVal formulario As Form)
            Dim sLinea As String
            Try
                sLinea = Now.ToString("yyyy-MM-dd HH:mm:ss") & vbTab & formulario.Name & vbTab & ex.Message & Environment.NewLine
                System.IO.File.AppendAllText(System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Errores.log"), sLinea)
            Catch
                'Un fallo al escribir el log no detiene el trabajo.
            End Try
        End Sub

    End Module

End Namespace
