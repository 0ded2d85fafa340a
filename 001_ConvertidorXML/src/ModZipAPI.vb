Imports ICSharpCode.SharpZipLib.Zip

''' <summary>
''' Zip handling for the configuration files handed out as .zip.
''' </summary>
Module ModZipAPI

    ''' <summary>
    ''' Extracts every entry of archivoZip into carpetaDestino, keeping the folders stored in the
    ''' zip. Existing files are replaced only when sobrescribir is True.
    ''' </summary>
    Public Sub DescomprimirArchivoZIP(ByVal archivoZip As String, ByVal carpetaDestino As String, ByVal sobrescribir As Boolean)
        Dim zip As New FastZip
        zip.ExtractZip(archivoZip, carpetaDestino, If(sobrescribir, FastZip.Overwrite.Always, FastZip.Overwrite.Never), Nothing, Nothing, Nothing, False)
    End Sub

End Module
