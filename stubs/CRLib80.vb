' Stand-in for the maker's library CRLib80 (not available): the class CRBiblioteca behind
' CRRotinas.oLib. It builds the date literal that each step writes into DB_VERSAO and
' SIS_CONTROLE_SERVICO, gives the type and class codes the steps pass to fTpDado or compare with
' mClasseBD, and turns numbers and texts into SQL literals.
Namespace CRLib80

    Public Class CRBiblioteca

        ' mClasseBD code of Oracle (Pack1.SvcPack597-599: tablespace prompt and TABLESPACE clauses).
        Public ReadOnly Property CR_nTipoBDOracle As Short = 1
        ' fTpDado type codes (Pack1.SvcPack597-599): 10 VARCHAR(size), 8 date, 7 NUMERIC(18,6).
        Public ReadOnly Property CR_nTipoCampoTexto As Short = 10
        Public ReadOnly Property CR_nTipoCampoData As Short = 8
        Public ReadOnly Property CR_nTipoCampoNumero As Short = 7

        ''' <summary>
        ''' Returns the date literal for database class pClasseBD, to be placed unquoted in the SQL.
        ''' pData is a date, or its text as dd/mm/yyyy with the date separator of the current
        ''' culture (what Format6(…, "dd/mm/yyyy") gives); only the day is kept. Class 0 (Access)
        ''' gets #mm/dd/yyyy#, classes 1 (Oracle), 3 (PostgreSQL) and 4 (SAP HANA)
        ''' TO_DATE('dd/mm/yyyy', 'DD/MM/YYYY'), class 2 (SQL Server)
        ''' CONVERT(DATETIME, 'dd/mm/yyyy', 103), any other class 'dd/mm/yyyy' (as
        ''' CRRotinas.fFormatData writes it). A null or empty date gives NULL. Every caller passes
        ''' "" as pOpcao or leaves it out.
        ''' </summary>
        Public Function CR_fFormatDataEdit(ByVal pData As Object, ByVal pClasseBD As Short, Optional ByVal pOpcao As String = "") As String
            Dim dData As Date
            Dim sData As String

            If pData Is Nothing OrElse IsDBNull(pData) OrElse CStr(pData) = "" Then Return "NULL"
            If TypeOf pData Is Date Then
                dData = pData
            Else
                dData = Date.ParseExact(Trim(CStr(pData)), "d/M/yyyy", Globalization.CultureInfo.CurrentCulture)
            End If
            sData = dData.ToString("dd/MM/yyyy", Globalization.CultureInfo.InvariantCulture)

            Select Case pClasseBD
                Case 0
                    Return "#" & dData.ToString("MM/dd/yyyy", Globalization.CultureInfo.InvariantCulture) & "#"
                Case 1, 3, 4
                    Return "TO_DATE('" & sData & "', 'DD/MM/YYYY')"
                Case 2
                    Return "CONVERT(DATETIME, '" & sData & "', 103)"
                Case Else
                    Return "'" & sData & "'"
            End Select
        End Function

        ''' <summary>
        ''' Shows a number as text in the current culture, with group separators and at least two
        ''' decimals, keeping every decimal it has (1234.5 gives "1,234.50"; "1.234,50" under
        ''' pt-BR). A null gives "". Pack1.SvcPack569 passes the result to CR_DesformatVlr.
        ''' </summary>
        Public Function CR_fFormataValor(ByVal pValor As Object) As String
            If pValor Is Nothing OrElse IsDBNull(pValor) Then Return ""
            Return CDec(pValor).ToString("#,##0.00##########", Globalization.CultureInfo.CurrentCulture)
        End Function

        ''' <summary>
        ''' Same as CR_fDesformatVlr (Pack1.SvcPack569 calls it under this name).
        ''' </summary>
        Public Function CR_DesformatVlr(ByVal pValor As Object) As String
            Return CR_fDesformatVlr(pValor)
        End Function

        ''' <summary>
        ''' Returns a number as SQL number text: no group separators, "." as the decimal point. A
        ''' number is written as it is; a text is read as written in the current culture (by CStr or
        ''' CR_fFormataValor), so "1,234.50" (or "1.234,50" under pt-BR) gives "1234.50". A null
        ''' or empty value gives NULL.
        ''' </summary>
        Public Function CR_fDesformatVlr(ByVal pValor As Object) As String
            Dim oFormato As Globalization.NumberFormatInfo = Globalization.CultureInfo.CurrentCulture.NumberFormat
            Dim sValor As String

            If pValor Is Nothing OrElse IsDBNull(pValor) Then Return "NULL"
            If Not TypeOf pValor Is String Then Return Convert.ToString(pValor, Globalization.CultureInfo.InvariantCulture)
            sValor = Trim(pValor)
            If sValor = "" Then Return "NULL"
            sValor = sValor.Replace(oFormato.NumberGroupSeparator, "")
            Return sValor.Replace(oFormato.NumberDecimalSeparator, ".")
        End Function

        ''' <summary>
        ''' Returns the text ready to go between single quotes in SQL: each ' is doubled.
        ''' </summary>
        Public Function CR_fCheckTexto(ByVal pTexto As Object) As String
            Return Replace(CStr(pTexto), "'", "''")
        End Function

    End Class

End Namespace
