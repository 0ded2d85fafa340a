' Fills the four valid-value lists inherited from CntrlValidacionesAC: depositaries, SINPE
' identification types, instrument states and client types. Each list comes from a matching
' ControlAdminXML getter. Loading happens once during construction, after the base constructor has
' run. CargarRepositorios calls the four Leer methods in a fixed order, and each one assigns
' exactly one list.
Imports NORREVAN.Ingresadores.ValidacionesAC

Public Class CntrlValidacionesAClocal
    Inherits CntrlValidacionesAC

#Region "CONSTRUCTORES"

    Friend Sub New()
        MyBase.New()
        ' Runs after MyBase.New, so all four lists are populated before any caller receives the
        ' instance.
        Me.CargarRepositorios()
    End Sub

#End Region


#Region "PRIVADA"

    ''' <summary>
    ''' Although it is public, each call replaces the lists with fresh getter results rather than
    ''' appending to them.
    ''' </summary>
    Public Sub CargarRepositorios()
        Me.LeerDepositarios()
        Me.LeerTiposDeIdentificación()
        Me.LeerEstadosInstrumento()
        Me.LeerTiposCliente()
    End Sub

    Protected Sub LeerDepositarios()
        Me.ListaDepositariosVálidos = ControlAdminXML.getAC_Depositarios()
    End Sub

    Protected Sub LeerTiposDeIdentificación()
        Me.ListaTipoIdentificacionVálidos = ControlAdminXML.getAC_TiposIdentificacionSinpe()
    End Sub

    Protected Sub LeerEstadosInstrumento()
        Me.ListaEstadosInstrumentosVálidos = ControlAdminXML.getAC_EstadoInstrumento()
    End Sub

    Protected Sub LeerTiposCliente()
        Me.ListaTipoClienteVálidos = ControlAdminXML.getAC_TipoCliente()
    End Sub


#End Region

End Class
