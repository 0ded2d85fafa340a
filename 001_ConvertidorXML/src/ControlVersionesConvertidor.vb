' Loads the converter's version entries from the configuration file and looks them up by Id prefix
' or by exact Id. The parameterless GetTagsVersiones does the reading and the other two call it,
' so every lookup reloads the file.
#Region "Imports..."
Imports System.Xml
Imports System.Text
Imports System.Windows.Forms
#End Region

Module ControlVersionesConvertidor

#Region "Métodos..."

    ''' <summary>
    ''' Obtiene el archivo de versiones y decodifica su contenido
    ''' </summary>
    Friend Function GetTagsVersiones() As List(Of VersionConvertidor)
        Try
            Dim versiones As New List(Of VersionConvertidor)
            Dim version As VersionConvertidor = Nothing
            Dim xmlDoc As New XmlDocument
            xmlDoc.Load(My.Application.Info.DirectoryPath & RUTA_CONF)
            ' Every dato element under any VersionesValidaciones element is read; each needs id,
            ' version, fecha and detalle attributes, or reading .Value fails.
            For Each nodo As XmlNode In xmlDoc.SelectNodes("//VersionesValidaciones/dato")
                version = New VersionConvertidor
                version.Id = nodo.Attributes("id").Value
                version.Version = nodo.Attributes("version").Value
                ' fecha is Base64 of UTF-8 text that must be exactly in yyyy-MM-dd form, or
                ' ParseExact throws.
                version.FechaInicio = DateTime.ParseExact(Encoding.UTF8.GetString(Convert.FromBase64String(nodo.Attributes("fecha").Value)), "yyyy-MM-dd", Nothing)
                version.Detalle = nodo.Attributes("detalle").Value
                versiones.Add(version)
            Next
            Return versiones
        Catch
            MsgBox("Hubo un problema al leer el archivo de configuración y podría estar corrupto. Consulte con la Mesa de Ayuda.")
            Return New List(Of VersionConvertidor)
        End Try
    End Function

    ''' <summary>
    ''' Obtiene el archivo de versiones y devuelve las que corresponden al tipo de información indicado
    ''' </summary>
    Friend Function GetTagsVersiones(ByVal pPrefijoTipoInfo As String) As List(Of VersionConvertidor)
        Dim versiones As List(Of VersionConvertidor) = GetTagsVersiones()
        If versiones Is Nothing Then Return Nothing
        If versiones.Count <= 0 Then Return versiones
        Return versiones.FindAll(Function(p) p.Id.ToUpper.StartsWith(pPrefijoTipoInfo.ToUpper))
    End Function

    ''' <summary>
    ''' Devuelve el objeto VersionConvertidor que tiene el Id solicitado
    ''' </summary>
    Friend Function GetTagsVersionesXId(ByVal pId As String) As VersionConvertidor
        Dim versiones As List(Of VersionConvertidor) = GetTagsVersiones()
        If versiones Is Nothing Then Return Nothing
        If versiones.Count <= 0 Then Return Nothing
        ' Trimmed, case-insensitive match; with duplicate Ids the first in file order wins, and
        ' Nothing comes back if none matches.
        Return versiones.Find(Function(p) p.Id.ToUpper.Trim = pId.ToUpper.Trim)
    End Function

#End Region

End Module
