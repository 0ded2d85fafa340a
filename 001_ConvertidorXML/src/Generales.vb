''' <summary>
''' Lookups shared by the whole program that are read before the main form exists.
''' </summary>
Module Generales

    ''' <summary>
    ''' Start date of each validation version of the Inmobiliarios files, keyed by its Id. It is
    ''' empty when ConvertidorCarteras.config cannot be read, and frmPrincipal_Load then exits.
    ''' </summary>
    Public Function getVersionesValidacionesIM() As Dictionary(Of String, DateTime)
        Dim versiones As New Dictionary(Of String, DateTime)
        For Each version As VersionConvertidor In ControlVersionesConvertidor.GetTagsVersiones(prefijoInmobiliaria)
            versiones(version.Id) = version.FechaInicio
        Next
        Return versiones
    End Function

End Module
