' Reads locale settings of the current Windows user through kernel32 and builds Spanish-language
' hints for date and number text that did not match its expected format. The LOCALE_ constants are
' LCTYPE codes for GetEntry, which calls GetLocaleInfo twice: once to learn the buffer size and
' once to fill the buffer. The two diagnostic functions do not use the API calls. Each tries a
' fixed list of formats or cultures in order and returns a message for the first acceptable match,
' or an empty string when nothing applies.
Imports System.Globalization

''' <summary>
''' This module is itself named CultureInfo, so code inside it must write
''' System.Globalization.CultureInfo in full to reach the framework class; the short name resolves
''' to this module.
''' </summary>
Module CultureInfo
    Public Const LOCALE_ILANGUAGE As Short = &H1
    Public Const LOCALE_SLANGUAGE As Short = &H2
    Public Const LOCALE_SENGLANGUAGE As Short = &H1001 'English name of language
    Public Const LOCALE_SABBREVLANGNAME As Short = &H3
    Public Const LOCALE_SNATIVELANGNAME As Short = &H4
    Public Const LOCALE_ICOUNTRY As Short = &H5
    Public Const LOCALE_SCOUNTRY As Short = &H6
    Public Const LOCALE_SENGCOUNTRY As Short = &H1002
    Public Const LOCALE_SABBREVCTRYNAME As Short = &H7
    Public Const LOCALE_SNATIVECTRYNAME As Short = &H8
    Public Const LOCALE_IDEFAULTLANGUAGE As Short = &H9
    Public Const LOCALE_IDEFAULTCOUNTRY As Short = &HA
    Public Const LOCALE_IDEFAULTCODEPAGE As Short = &HB
    Public Const LOCALE_SLIST As Short = &HC
    Public Const LOCALE_IMEASURE As Short = &HD
    Public Const LOCALE_SDECIMAL As Short = &HE
    Public Const LOCALE_STHOUSAND As Short = &HF
    Public Const LOCALE_SGROUPING As Short = &H10
    Public Const LOCALE_IDIGITS As Short = &H11
    Public Const LOCALE_ILZERO As Short = &H12
    Public Const LOCALE_SNATIVEDIGITS As Short = &H13
    Public Const LOCALE_SCURRENCY As Short = &H14
    Public Const LOCALE_SINTLSYMBOL As Short = &H15
    Public Const LOCALE_SMONDECIMALSEP As Short = &H16
    Public Const LOCALE_SMONTHOUSANDSEP As Short = &H17
    Public Const LOCALE_SMONGROUPING As Short = &H18
    Public Const LOCALE_ICURRDIGITS As Short = &H19
    Public Const LOCALE_IINTLCURRDIGITS As Short = &H1A
    Public Const LOCALE_ICURRENCY As Short = &H1B
    Public Const LOCALE_INEGCURR As Short = &H1C
    Public Const LOCALE_SDATE As Short = &H1D
    Public Const LOCALE_STIME As Short = &H1E
    Public Const LOCALE_SSHORTDATE As Short = &H1F
    Public Const LOCALE_SLONGDATE As Short = &H20
    Public Const LOCALE_STIMEFORMAT As Short = &H1003
    Public Const LOCALE_IDATE As Short = &H21
    Public Const LOCALE_ILDATE As Short = &H22
    Public Const LOCALE_ITIME As Short = &H23
    Public Const LOCALE_ICENTURY As Short = &H24
    Public Const LOCALE_ITLZERO As Short = &H25
    Public Const LOCALE_IDAYLZERO As Short = &H26
    Public Const LOCALE_IMONLZERO As Short = &H27
    Public Const LOCALE_S1159 As Short = &H28
    Public Const LOCALE_S2359 As Short = &H29
    Public Const LOCALE_SDAYNAME1 As Short = &H2A
    Public Const LOCALE_SDAYNAME2 As Short = &H2B
    Public Const LOCALE_SDAYNAME3 As Short = &H2C
    Public Const LOCALE_SDAYNAME4 As Short = &H2D
    Public Const LOCALE_SDAYNAME5 As Short = &H2E
    Public Const LOCALE_SDAYNAME6 As Short = &H2F
    Public Const LOCALE_SDAYNAME7 As Short = &H30
    Public Const LOCALE_SABBREVDAYNAME1 As Short = &H31
    Public Const LOCALE_SABBREVDAYNAME2 As Short = &H32
    Public Const LOCALE_SABBREVDAYNAME3 As Short = &H33
    Public Const LOCALE_SABBREVDAYNAME4 As Short = &H34
    Public Const LOCALE_SABBREVDAYNAME5 As Short = &H35
    Public Const LOCALE_SABBREVDAYNAME6 As Short = &H36
    Public Const LOCALE_SABBREVDAYNAME7 As Short = &H37
    Public Const LOCALE_SMONTHNAME1 As Short = &H38
    Public Const LOCALE_SMONTHNAME2 As Short = &H39
    Public Const LOCALE_SMONTHNAME3 As Short = &H3A
    Public Const LOCALE_SMONTHNAME4 As Short = &H3B
    Public Const LOCALE_SMONTHNAME5 As Short = &H3C
    Public Const LOCALE_SMONTHNAME6 As Short = &H3D
    Public Const LOCALE_SMONTHNAME7 As Short = &H3E
    Public Const LOCALE_SMONTHNAME8 As Short = &H3F
    Public Const LOCALE_SMONTHNAME9 As Short = &H40
    Public Const LOCALE_SMONTHNAME10 As Short = &H41
    Public Const LOCALE_SMONTHNAME11 As Short = &H42
    Public Const LOCALE_SMONTHNAME12 As Short = &H43
    Public Const LOCALE_SABBREVMONTHNAME1 As Short = &H44
    Public Const LOCALE_SABBREVMONTHNAME2 As Short = &H45
    Public Const LOCALE_SABBREVMONTHNAME3 As Short = &H46
    Public Const LOCALE_SABBREVMONTHNAME4 As Short = &H47
    Public Const LOCALE_SABBREVMONTHNAME5 As Short = &H48
    Public Const LOCALE_SABBREVMONTHNAME6 As Short = &H49
    Public Const LOCALE_SABBREVMONTHNAME7 As Short = &H4A
    Public Const LOCALE_SABBREVMONTHNAME8 As Short = &H4B
    Public Const LOCALE_SABBREVMONTHNAME9 As Short = &H4C
    Public Const LOCALE_SABBREVMONTHNAME10 As Short = &H4D
    Public Const LOCALE_SABBREVMONTHNAME11 As Short = &H4E
    Public Const LOCALE_SABBREVMONTHNAME12 As Short = &H4F
    Public Const LOCALE_SABBREVMONTHNAME13 As Short = &H100F
    Public Const LOCALE_SPOSITIVESIGN As Short = &H50
    Public Const LOCALE_SNEGATIVESIGN As Short = &H51
    Public Const LOCALE_IPOSSIGNPOSN As Short = &H52
    Public Const LOCALE_INEGSIGNPOSN As Short = &H53
    Public Const LOCALE_IPOSSYMPRECEDES As Short = &H54
    Public Const LOCALE_IPOSSEPBYSPACE As Short = &H55
    Public Const LOCALE_INEGSYMPRECEDES As Short = &H56
    Public Const LOCALE_INEGSEPBYSPACE As Short = &H57
    Private Const LOCALE_USER_DEFAULT As Short = &H400
    Private Const LOCALE_SYSTEM_DEFAULT As Integer = &H400

    Private Declare Function GetSystemDefaultLCID Lib "kernel32" () As Int32

    Public Declare Function GetUserDefaultLCID Lib "kernel32.dll" () As Int32

    ''' <summary>
    ''' The alias binds to the ANSI entry point. cchData is the buffer size in characters, counting
    ''' the terminating null, and GetEntry relies on the string buffer coming back filled by the
    ''' second call.
    ''' </summary>
    Private Declare Function GetLocaleInfo Lib "kernel32" Alias "GetLocaleInfoA" (ByVal Locale As Int32, _
    ByVal LCType As Int32, _
    ByVal lpLCData As String, _
    ByVal cchData As Int32) As Int32


    ''' <summary>
    ''' Returns the user-locale text for the LCTYPE code in ID. The first GetLocaleInfo call passes
    ''' a buffer size of zero, so the API returns the required length including the null, and that
    ''' length minus one is the text length. Example: a one-character separator makes the first call
    ''' return 2, so nullpos is 1, the second call gets a two-space buffer, and Left keeps one
    ''' character.
    ''' </summary>
    Public Function GetEntry(ByRef ID As Integer) As String
        Dim lnglocale As Integer
        Dim stdcurrent As String
        Dim nullpos As Integer
        Dim theentries As Integer ' You may specify a locale identifier (lcid) to retrieve locale information 
        ' for any such locale, or use an input value of LOCALE_SYSTEM_DEFAULT 
        ' or LOCALE_USER_DEFAULT to specify the default system or user locales.

        stdcurrent = String.Empty
        ' The user's locale is read, not the system default.
        lnglocale = GetUserDefaultLCID()
        ' If this call fails and returns 0, nullpos becomes -1 and the later Left call raises an
        ' ArgumentException for the negative length.
        nullpos = GetLocaleInfo(lnglocale, ID, stdcurrent, 0) - 1 'all the LCTYPE constants are declared above
        stdcurrent = Space(nullpos + 1)
        ' The size passed is nullpos + 1 so that the terminating null fits in the buffer.
        theentries = GetLocaleInfo(lnglocale, ID, stdcurrent, nullpos + 1)
        ' Left cuts off the null character that the API writes into the last slot of the buffer.
        GetEntry = Left(stdcurrent, nullpos)
    End Function

    ''' <summary>
    ''' Suggests that a date string may come from another regional setting. If the trimmed value
    ''' parses exactly under one of six month-first or year-first patterns in the invariant culture,
    ''' the message names that pattern and formatoEsperado. Blank or Nothing input returns an empty
    ''' string. The first matching pattern in array order wins, so two-digit month and day with
    ''' slashes report MM/dd/yyyy rather than M/d/yyyy.
    ''' </summary>
    Public Function ObtenerDiagnosticoRegionalFecha(valor As String, formatoEsperado As String) As String
        If String.IsNullOrWhiteSpace(valor) Then Return String.Empty
        Dim fecha As Date
        Dim posiblesFormatos As String() = {"MM/dd/yyyy", "M/d/yyyy", "MM-dd-yyyy", "M-d-yyyy", "yyyy-MM-dd", "yyyy/MM/dd"}

        For Each formatoPosible As String In posiblesFormatos
            ' DateTimeStyles.None rejects leading and trailing whitespace, so the value is trimmed
            ' before parsing.
            If Date.TryParseExact(valor.Trim(), formatoPosible, System.Globalization.CultureInfo.InvariantCulture, DateTimeStyles.None, fecha) Then
                Return " Posible diferencia de configuración regional: el valor parece estar en formato " & formatoPosible & " y no en " & formatoEsperado & "."
            End If
        Next

        Return String.Empty
    End Function

    ''' <summary>
    ''' Parses the trimmed value as Decimal with NumberStyles.Number under en-US, es-CR, es-ES and
    ''' es-MX, in that order. The first culture that accepts it and whose name differs from
    ''' CurrentCulture.Name yields a message quoting that culture's decimal and group separators. A
    ''' match in the current culture is skipped and the search goes on. Example: with en-US current,
    ''' a plain 100 is accepted by en-US, which is skipped, and then by es-CR, so the message names
    ''' es-CR.
    ''' </summary>
    Public Function ObtenerDiagnosticoRegionalDecimal(valor As String) As String
        If String.IsNullOrWhiteSpace(valor) Then Return String.Empty
        Dim numero As Decimal
        Dim posiblesCultures As String() = {"en-US", "es-CR", "es-ES", "es-MX"}

        For Each cultureName As String In posiblesCultures
            Dim culture = New System.Globalization.CultureInfo(cultureName)
            If Decimal.TryParse(valor.Trim(), NumberStyles.Number, culture, numero) Then
                If cultureName <> System.Globalization.CultureInfo.CurrentCulture.Name Then
                    Return " Posible diferencia de configuración regional: el valor numérico coincide con " & cultureName & " (decimal '" & culture.NumberFormat.NumberDecimalSeparator & "', miles '" & culture.NumberFormat.NumberGroupSeparator & "')."
                End If
            End If
        Next

        Return String.Empty
    End Function

End Module
