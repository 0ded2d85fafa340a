' Turns one tab-separated investment line into either a typed EntidadInversion or an
' EntidadInversionesTexto of trimmed strings. Both parsers pass a 1-based cursor to
' getNextTokenIE, which moves it one field at a time, so fields must be read in a fixed column
' order. That order differs between the two parsers: the text one reads the ISIN second, the typed
' one eighth. A separate routine reads a fixed comma-separated file with TextFieldParser, skips
' its header and writes the first three columns to the console.
Imports Microsoft.VisualBasic.FileIO

Friend Module ControlParseInversiones
	''' <summary>
	''' indice is 1-based and is advanced past the tab, CR or LF that ends the token, so the next
	''' call starts on the following field. Two adjacent tabs give an empty token. Returns empty
	''' once indice passes the string length.
	''' </summary>
	Public Function getNextTokenIE(ByRef tira As String, ByRef indice As Integer) As String
		Dim res As String = ""

		If indice <= tira.Length Then
			' A token ends at a tab, CR or LF, and the increment after the loop skips that
			' delimiter. For example, with "1<tab>AB" the first call returns "1" and moves indice
			' from 1 to 3.
			While carPos(tira, indice) <> vbTab And carPos(tira, indice) <> Chr(13) And carPos(tira, indice) <> Chr(10) And indice <= Len(tira)
				res = res & carPos(tira, indice)
				indice = indice + 1
			End While
			indice = indice + 1

			getNextTokenIE = res
		Else
			getNextTokenIE = String.Empty
		End If
	End Function
	Public Function parseLineaInversiones(ByRef linea As String) As EntidadInversion
		Dim result As New EntidadInversion
		Dim indice As Integer = 1
		Dim s As String = getNextTokenIE(linea, indice)
		' CShort throws on an empty or non-numeric first field, so a line without a type code
		' fails here.
		result.coTipoTitulo = CShort(s)

		s = getNextTokenIE(linea, indice)
		result.nmEmisor = Trim(s)

		s = getNextTokenIE(linea, indice)
		result.nmInstrumento = Trim(s)

		s = getNextTokenIE(linea, indice)
		result.coMoneda = Trim(s)

		s = getNextTokenIE(linea, indice)
		' The maturity date is converted only for type codes 1, 5 and 8. For other types the
		' column is still consumed and the field keeps the default Date.
		If result.coTipoTitulo = 1 Or result.coTipoTitulo = 5 Or result.coTipoTitulo = 8 Then
			result.feVencimiento = CDate(s)
		Else
			result.feVencimiento = Nothing
		End If

		s = getNextTokenIE(linea, indice)
		result.moValorInversion = CDec(s)

		s = getNextTokenIE(linea, indice)
		' A string compared with Nothing treats it as empty, so a blank token leaves the amount at
		' zero.
		If s <> Nothing Then
			result.moValorProductos = CDec(s)
		Else
			result.moValorProductos = Nothing
		End If

		s = getNextTokenIE(linea, indice)
		result.coISIN = Trim(s)

		s = getNextTokenIE(linea, indice)
		If s <> String.Empty Then
			result.coCuentaModelo = CLng(s)
		Else
			result.coCuentaModelo = Nothing
		End If

		s = getNextTokenIE(linea, indice)
		' The products account is read only for type 1, and a blank value there keeps the default
		' of zero.
		If result.coTipoTitulo = 1 Then
			If s <> String.Empty Then
				result.coCuentaProductos = CLng(s)
			End If
		Else
			result.coCuentaProductos = Nothing
		End If

		parseLineaInversiones = result
	End Function


	Public Function parseLineaInversionesTexto(ByRef linea As String) As EntidadInversionesTexto
		Dim result As New EntidadInversionesTexto
		Dim indice As Integer = 1
		Dim s As String = getNextTokenIE(linea, indice)
		' Every column stays as trimmed text, so this parser converts nothing.
		result.coTipoTitulo = Trim(s)

		s = getNextTokenIE(linea, indice)
		result.coISIN = Trim(s)

		s = getNextTokenIE(linea, indice)
		result.nmEmisor = Trim(s)

		s = getNextTokenIE(linea, indice)
		result.nmInstrumento = Trim(s)

		s = getNextTokenIE(linea, indice)
		result.coMoneda = Trim(s)

		s = getNextTokenIE(linea, indice)
		result.feVencimiento = Trim(s)

		s = getNextTokenIE(linea, indice)
		result.moValorInversion = Trim(s)

		s = getNextTokenIE(linea, indice)
		result.moValorProductos = Trim(s)

		s = getNextTokenIE(linea, indice)
		result.coCuentaModelo = Trim(s)

		s = getNextTokenIE(linea, indice)
		result.coCuentaProductos = Trim(s)

		parseLineaInversionesTexto = result
	End Function

	Sub parseArchivoCSV()
		Dim coTipoTitulo As String
		Dim coISIN As String
		Dim nmEmisor As String

		Dim reader As New TextFieldParser("D:\temp\InversionesEmpresas_1.csv")
		Dim fields() As String

		reader.Delimiters = New String() {","}
		reader.TextFieldType = FieldType.Delimited
		reader.ReadLine() ' skip header line

		While reader.EndOfData = False

			fields = reader.ReadFields
			' Each row needs at least three fields, and only those three are read.
			coTipoTitulo = fields(0)
			coISIN = fields(1)
			nmEmisor = fields(2)
			Console.WriteLine(String.Format("{0} - {1} - {2}", coTipoTitulo, coISIN, nmEmisor))
		End While
		reader.Close()

	End Sub
End Module
