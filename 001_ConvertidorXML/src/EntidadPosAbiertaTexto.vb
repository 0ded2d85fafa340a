''' <summary>
''' One open position with every value still as text, validated before conversion.
''' </summary>
Friend Class EntidadPosAbiertaTexto

    Public coCanalVenta As String					'B: Bolsa, I:INF
    Public coPosicionAPlazo As String				'Descripción Posición   C: Compra, V: Venta
    Public coTipoOperacion As String				'Tipo de Operación	    ML,RP
    Public nuOperacion As String					'Número de Operación
    Public feOperacion As String					'Fecha de Operación
    Public fePlazo As String							  'Fecha de Plazofeo
    Public coMoneda As String						  'Código Moneda
    Public moPlazo As String						  'Monto de Plazofeo Stock
    Public nmInstrumentoSuby As String			'Nemotécnico Instrumento
    Public nmEmisor As String						  'Nombre del Emisor
    Public feVencSuby As String			        'Fecha de Vencimiento Instrumento
    Public coCliente As String                                          'Código Cliente
    Public coTipoIdentificacion As String		'Tipo Identificación
    Public coIdentificacion As String			'Identificación
    Public noCliente As String       		          'Nombre del Cliente
    Public coPuestoContraparte As String			'Puesto
    Public CoISIN As String							            'Código ISIN para el instrumento

    Public Function validaCanalVenta() As Boolean
        'Revisa si el canal de venta es de Bolsa, caso contrario es negocio de INF

        If UCase(coCanalVenta) = "B" Or UCase(coCanalVenta) = "I" Then
            Return True
        Else
            Return False
        End If

    End Function

    Public Function validaPosicionAPlazo() As Boolean
        'Revisa si la posición es de Compra o de Venta

        If UCase(coPosicionAPlazo) = "C" Or UCase(coPosicionAPlazo) = "V" Then
            Return True
        Else
            Return False
        End If

    End Function

    Public Function validaTipoOperacion(ByRef msg As String) As Boolean

        If (UCase(coTipoOperacion) = "ML" Or UCase(coTipoOperacion) = "RP" Or UCase(coTipoOperacion) = "RT") And UCase(coCanalVenta) = "B" Then 'Bolsa
            Return True
        ElseIf (UCase(coTipoOperacion) = "RP" Or UCase(coTipoOperacion) = "OT") And UCase(coCanalVenta) = "I" Then 'INF
            Return True
        Else
            ' msg is only written on failure. On success it keeps whatever the caller passed in.
            msg = "El Tipo de Operación (" & coTipoOperacion & ") no es válido para el Canal de Venta (" & UCase(coCanalVenta) & ")."
            Return False
        End If

    End Function

    Public Function validaMoneda(ByRef valores() As clsMoneda) As Boolean

        Dim cont As Short
        Dim ctrl As Boolean

        ctrl = False

        'Verifica que exista el valor
        Do While valores(cont) IsNot Nothing And Not ctrl
            If UCase(coMoneda) = UCase(valores(cont).CoMoneda) Then
                ctrl = True
            End If
            cont = cont + 1
        Loop
        Return ctrl

    End Function

    Public Function validaInstrumento(ByRef valores() As clsInstrumento) As Boolean

        Dim cont As Short
        Dim ctrl As Boolean

        ctrl = False
        'verifica que exista el valor
        Do While valores(cont) IsNot Nothing And Not ctrl
            If UCase(coCanalVenta) = "B" Then
                If UCase(nmInstrumentoSuby) = UCase(valores(cont).nmInstrumentoSuby) Then
                    ctrl = True
                End If
            Else
                ' Any channel other than B accepts any value. This happens only when the list has
                ' at least one entry, so an empty list returns False for every channel.
                ctrl = True
            End If

            cont = cont + 1
        Loop
        Return ctrl

    End Function

    Public Function validaEmisor(ByRef valores() As clsEmisor) As Boolean

        Dim cont As Short
        Dim ctrl As Boolean

        ctrl = False
        'verifica que exista el valor
        Do While valores(cont) IsNot Nothing And Not ctrl
            If UCase(coCanalVenta) = "B" Then
                If UCase(nmEmisor) = UCase(valores(cont).nmEmisor) Then
                    ctrl = True
                End If
            Else
                ctrl = True
            End If
            cont = cont + 1
        Loop
        Return ctrl

    End Function


    Public Function validaPuestoContraparte(ByRef valores() As clsPuestosBNV) As Boolean

        Dim cont As Short
        Dim ctrl As Boolean

        ctrl = False
        'verifica que exista el valor
        Do While valores(cont) IsNot Nothing And Not ctrl
            If UCase(coCanalVenta) = "B" Then
                If UCase(coPuestoContraparte) = UCase(valores(cont).coPuestoContraparte) Then
                    ctrl = True
                End If
            Else
                ctrl = True
            End If
            cont = cont + 1
        Loop
        Return ctrl

    End Function

    Public Function validaTipoIdentificacion(ByRef valores() As clsTipoIdentificacion) As Boolean

        Dim cont As Short
        Dim ctrl As Boolean

        ctrl = False
        'Verifica que exista el valor
        Do While valores(cont) IsNot Nothing And Not ctrl
            If UCase(coTipoIdentificacion) = UCase(valores(cont).CoTipoIdentificacion) Then
                ctrl = True
            End If
            cont = cont + 1
        Loop
        Return ctrl
    End Function

End Class
