''' <summary>
''' Plain field holders, mostly code/description pairs, plus local issuers, package-role links and
''' accounting accounts. EntidadPaqInversion collects EntidadInversion lines. setLineaInversion
''' writes the given position into the line's nuLinea before appending it. getLineaInversion then
''' searches by that number rather than by list index, so callers must number the lines themselves.
''' </summary>
Friend Class clsROII_RolIntermediario
	Public CoRol As String

    Dim _deRol As String

    Property DeRol As String
        Get
            Return Me._deRol
        End Get
        Set(ByVal value As String)
            Me._deRol = value
        End Set
    End Property

    Dim _coEntidad As String


    Property CoEntidad As String
        Get
            Return Me._coEntidad
        End Get
        Set(ByVal value As String)
            Me._coEntidad = value
        End Set
    End Property

    Public NemoEntidad As String


End Class
Friend Class clsROII_FormaLiquidacion
	Public CoForma As String
	Public DeForma As String
End Class
Friend Class clsROII_TipoIdentificacion
	Public CoTipoId As String
	Public DeTipoId As String
End Class
Friend Class clsROII_RolOperacion
	Public CoOperacion As String
	Public DeOperacion As String
End Class
Friend Class clsROII_Moneda
	Public CoMoneda As String
	Public DeMoneda As String
End Class
Friend Class clsEmisoresLocales
	Public CeIdentificacion As String
	Public NmNorrevan As String
	Public NmBNV As String
	Public NoEmisor As String
End Class

'Tabla ROII_Roles_Paquete
Friend Class clsRolesPaquete
	''' <summary>
	''' Both keys here are Short, whereas CoRol in clsROII_RolIntermediario is a String.
	''' </summary>
	Public CoPaquete As Short
	Public CoRol As Short
End Class

'clase entidad para el manejo de lineas de inversion
Friend Class EntidadPaqInversion
	'operaciones de inversion  por paquete
	Private Const MAX_OPERACIONES_INVERSION As Short = 10000
	Friend Lineas As List(Of EntidadInversion)
	Public Sub New()
		Lineas = New List(Of EntidadInversion)
	End Sub
	Public Sub setLineaInversion(ByRef pos As Short, ByRef inversion As EntidadInversion)
		' The caller's object is changed in place, so adding the same instance twice lists it
		' twice with only the last position.
		inversion.nuLinea = pos
		Lineas.Add(inversion)
	End Sub
	Public Function getLineaInversion(ByVal pos As Short) As EntidadInversion
		Dim found As EntidadInversion
		' Find returns the first line with a matching number, or Nothing when none matches; insert
		' does not reject duplicate positions.
		found = Lineas.Find(Function(x) x.nuLinea = pos)
		Return found
	End Function
	Public Function numInversiones() As Integer
		' Counts every added entry, duplicates included.
		Return Lineas.Count
	End Function
End Class
'Tabla ROII_Cuentas_Contables
Friend Class clsCuentaContable
	Public CoCatalogo As String
	Public CoCuenta As Long
	Public NuNivel As Integer
	Public NoCuenta As String
End Class
