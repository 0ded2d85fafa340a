''' <summary>
''' Raw lines of an open positions file, before conversion.
''' </summary>
Friend Class ColeccionPosAbiertasTexto
    Inherits System.Collections.ObjectModel.Collection(Of EntidadPosAbiertaTexto)
End Class
