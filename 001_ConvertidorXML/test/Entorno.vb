<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the tests share: the main form as the program creates it, with the stand-in configuration
''' installed through ActualizarConfiguracion, and small files written for each test.
''' </summary>
Friend Module Entorno

    Private _ventana As frmPrincipal

    Public ReadOnly Property Carpeta As String
        Get
            Return My.Application.Info.DirectoryPath
        End Get
    End Property

    Public ReadOnly Property Ventana As frmPrincipal
        Get
            If _ventana Is Nothing Then
                _ventana = New frmPrincipal
                ' The roles that frmPrincipal_Load allows before it reads the configuration.
                Llamar("CargarListaRolesParticipantesPermitidos")
                Dim desc As String = ""
                Assert.True(Instalar(Path.Combine(Carpeta, "Datos", "Regulados.config"), desc), desc)
            End If
            Return _ventana
        End Get
    End Property

    ''' <summary>
    ''' Runs one of the form's own routines, as its toolbar handler does.
    ''' </summary>
    Public Function Llamar(ByVal rutina As String, ByVal ParamArray argumentos() As Object) As Object
        Return GetType(frmPrincipal).GetMethod(rutina, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public).Invoke(_ventana, argumentos)
    End Function

    ''' <summary>
    ''' Installs a configuration file as the toolbar's "Actualizar archivo de configuración" does.
    ''' </summary>
    Public Function Instalar(ByVal archivo As String, ByRef desc As String) As Boolean
        Dim v As frmPrincipal = If(_ventana, Ventana)
        Return ControlAdminXML.ActualizarConfiguracion(archivo, desc, v.ReguladoCmbo, v.ReguladoDocCmbo, v.PaqueteCmbo, v.PaqueteDocCmbo, v.PeriodoDocCmbo,
                                                       v.FondosInmobiliariosCmbo, v.PaqueteIMCmbo, v.PeriodoIMCmbo, v.ReguladoPACmbo, v.PaquetePACmbo,
                                                       v.ReguladoAuxiliarCustodiaCmbo, v.PaqueteAuxiliarCustodiaCmbo, v.PaqueteIECombo, v.PeriodoIECombo,
                                                       v.AnoIECombo, v.ProductosIECombo, v)
    End Function

    ''' <summary>
    ''' Runs accion and answers every message box or dialog that it opens with respuesta, as the
    ''' user would; returns the texts of the message boxes, in order.
    ''' </summary>
    Public Function Responder(ByVal respuesta As DialogResult, ByVal accion As Action) As List(Of String)
        Dim textos As New List(Of String)
        Dim reloj As New Timer With {.Interval = 50}
        AddHandler reloj.Tick, Sub()
                                   For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                       If f.Modal Then
                                           Dim texto = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
                                           textos.Add(If(texto Is Nothing, f.Text, texto.GetValue(f)))
                                           f.DialogResult = respuesta
                                       End If
                                   Next
                               End Sub
        reloj.Start()
        Try
            accion()
        Finally
            reloj.Dispose()
        End Try
        Return textos
    End Function

    ''' <summary>
    ''' A new empty folder, chosen as the exports' destination folder.
    ''' </summary>
    Public Function Destino() As String
        Dim salida As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString)
        Directory.CreateDirectory(salida)
        Ventana.DirDestinoTxt.Text = salida
        Return salida
    End Function

    Public Function Archivo(ByVal extension As String, ByVal ParamArray lineas() As String) As String
        Dim ruta As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString & extension)
        File.WriteAllLines(ruta, lineas)
        Return ruta
    End Function

    ''' <summary>
    ''' Text of a log that ControlBitacora wrote in the Temp folder.
    ''' </summary>
    Public Function Bitacora(ByVal nombre As String) As String
        Return File.ReadAllText(Environment.GetEnvironmentVariable("Temp") & nombre)
    End Function

End Module
