' Helper routines that migrate and reshape data over the shared ADO connection CRRotinas.mHdlADO.
' They rebuild PROJETO_PESSOA_ATIV_LOTAC from PROJETO_PESSOA_ATIV, fill LOTACAO's reduced code,
' and fill or remap the depESTpDepESocial codes of DEPENDENTE. Each function opens a recordset,
' walks it row by row, and runs one SQL statement per row. They all share the same error handler:
' the user is asked whether to continue, and declining stores the message in CRRotinas.mMsgErro
' and returns False. The remap functions change codes in place, so each one first checks TPDPESOC
' and returns early if that table already holds the expected content.
Imports VBLibrary

Partial Module Pack1
    
    ''' <summary>
    ''' Empties PROJETO_PESSOA_ATIV_LOTAC, then inserts one row for each PROJETO_PESSOA_ATIV row.
    ''' Each copy takes the source's person, project, activity, periods, participation,
    ''' preponderance, valid id and reserve, plus fixed values '000', 0 and a constant string.
    ''' Returns True when the loop ends and False when an error occurs and the user declines to
    ''' continue.
    ''' </summary>
    Private Function fTranfDadosProjPesAtvLot() As Boolean
        ' Any runtime error jumps to TrataErro. There the user chooses between skipping the
        ' failing statement and aborting the whole function.
        On Error GoTo TrataErro
        
        Dim sSQL As String
        Dim rc As ADODB.Recordset
        
        Dim sProcesso As String
        Dim sMsg As String
        
        ' Deleting first means a repeated run does not duplicate the copied rows. The table is
        ' rebuilt entirely from the current source.
        sSQL = "DELETE FROM PROJETO_PESSOA_ATIV_LOTAC"
        
        sProcesso = ""
        sMsg = ""
        
        CRRotinas.mHdlADO.Execute(sSQL)
        
        sSQL = "SELECT * FROM PROJETO_PESSOA_ATIV"
        rc = CRRotinas.mHdlADO.Execute(sSQL, , 0)
        
        Do While Not rc.EOF
            
            ' No column list is given, so the values must follow the target table's column order:
            ' person, project, activity, '000', 0, the constant string, initial period, final
            ' period, participation, preponderance, valid id, reserve.
            sSQL = "INSERT INTO PROJETO_PESSOA_ATIV_LOTAC VALUES("
            ' The person code is appended unquoted as a number. Text keys are concatenated with ""
            ' so a Null becomes an empty string, and embedded single quotes are doubled for the
            ' SQL literal.
            sSQL = sSQL & rc.Fields("pjpCodPessoa").Value
            sSQL = sSQL & ",'" & Replace(rc.Fields("pjpCodProjeto").Value & "", "'", "''")
            sSQL = sSQL & "','" & Replace(rc.Fields("pjpCodAtividade").Value & "", "'", "''")
            sSQL = sSQL & "','" & "000"
            sSQL = sSQL & "',0"
            sSQL = sSQL & ",'" & "XXXXXXXXXXXXXXXXX"
            ' Period and number fields are added unquoted. A null final period or preponderance is
            ' written as NULL; the initial period is a key column and is never null.
            sSQL = sSQL & "'," & rc.Fields("pjpCompetInicial").Value
            If VB6VariantMethods.IsNull6(rc.Fields("pjpCompetFinal").Value) Then
                sSQL = sSQL & ",NULL"
            Else
                sSQL = sSQL & "," & rc.Fields("pjpCompetFinal").Value
            End If
            ' Participation is converted by CRRotinas.oLib.CR_fDesformatVlr before being appended
            ' unquoted. It has no Null branch like the neighbouring fields.
            sSQL = sSQL & "," & CRRotinas.oLib.CR_fDesformatVlr(rc.Fields("pjpParticipacao").Value)
            If VB6VariantMethods.IsNull6(rc.Fields("pjpPreponderante").Value) Then
                sSQL = sSQL & ",NULL"
            Else
                sSQL = sSQL & "," & rc.Fields("pjpPreponderante").Value
            End If
            
            ' A Null valid id is written as NULL; otherwise the value is appended unquoted.
            If VB6VariantMethods.IsNull6(rc.Fields("pjpIdValido").Value) Then
                sSQL = sSQL & ",NULL"
            Else
                sSQL = sSQL & "," & rc.Fields("pjpIdValido").Value
            End If
            
            
            ' The reserve field also closes the VALUES parenthesis. Null and blank or
            ' whitespace-only values both become NULL, and anything else is quoted with its quotes
            ' doubled.
            If VB6VariantMethods.IsNull6(rc.Fields("pjpReserva").Value) Then
                sSQL = sSQL & ",NULL)"
            Else
                If Trim(rc.Fields("pjpReserva").Value) = "" Then
                    sSQL = sSQL & ",NULL)"
                Else
                    sSQL = sSQL & ",'" & Replace(rc.Fields("pjpReserva").Value & "", "'", "''") & "')"
                End If
            End If
            
            CRRotinas.mHdlADO.Execute(sSQL)
            rc.MoveNext()
            
            ' Yields to the message loop on every row so the UI stays responsive during long
            ' copies.
            VB6Methods.DoEvents6()
            
        Loop
        
        fTranfDadosProjPesAtvLot = True
        
        
TratarRetorno:
        
        rc = Nothing
        
        Exit Function

TrataErro:
        ' The message carries the error number, the description and the last SQL text built, so
        ' the user sees which statement failed.
        sMsg = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sProcesso & vbCrLf & sSQL
        
        ' Yes resumes at the statement after the one that raised. Inside the loop this skips only
        ' the failing Execute, and MoveNext carries on with the next row.
        If VB6Methods.MsgBox6(sMsg & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If
                
        ' No ends the run: the function returns False, exposes the message through
        ' CRRotinas.mMsgErro for the caller, and jumps to the cleanup label.
        fTranfDadosProjPesAtvLot = False
        CRRotinas.mMsgErro = sMsg
        Resume TratarRetorno
        
    End Function
  
    ''' <summary>
    ''' For each LOTACAO row whose lotCodLotacao is shorter than 13 characters, copies that code
    ''' into lotCodLotacaoReduzido. For example, a 10-character code is copied as is, while a
    ''' 13-character code leaves the reduced column untouched.
    ''' </summary>
    Private Function fTrasfColLotacaoReduzido() As Boolean
        On Error GoTo TrataErro
        
        Dim sSql As String
        Dim rc As ADODB.Recordset
        
        Dim sProcesso As String
        Dim sMsg As String
        
        sSql = "SELECT * FROM LOTACAO"
        
        sProcesso = ""
        sMsg = ""
        
        rc = CRRotinas.mHdlADO.Execute(sSql, , 0)
        
        Do While Not rc.EOF
            If VB6Methods.Len6(rc.Fields("lotCodLotacao").Value) < 13 Then
                ' The UPDATE matches the row by both lotCodEmpresa and lotCodLotacao. Quotes are
                ' doubled in all three literals.
                sSql = "UPDATE LOTACAO SET lotCodLotacaoReduzido = '" & Replace(rc.Fields("lotCodLotacao").Value & "", "'", "''") & "'"
                sSql = sSql & " WHERE lotCodEmpresa = '" & Replace(rc.Fields("lotCodEmpresa").Value & "", "'", "''") & "'"
                sSql = sSql & " AND lotCodLotacao = '" & Replace(rc.Fields("lotCodLotacao").Value & "", "'", "''") & "'"
                CRRotinas.mHdlADO.Execute(sSql)
            End If
            rc.MoveNext()
            VB6Methods.DoEvents6()
        Loop
        
        fTrasfColLotacaoReduzido = True
        
        
TratarRetorno:
        
        rc = Nothing
        
        Exit Function

TrataErro:
        sMsg = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sProcesso & vbCrLf & sSql
        
        If VB6Methods.MsgBox6(sMsg & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If
                
        fTrasfColLotacaoReduzido = False
        CRRotinas.mMsgErro = sMsg
        Resume TratarRetorno
        Resume
    End Function
  

    ''' <summary>
    ''' Shifts existing dependent codes '02' through '10' up by one. It is skipped when TPDPESOC
    ''' already has 12 or more rows. On that early exit the GoTo bypasses the True assignment, so
    ''' the function returns its default, False.
    ''' </summary>
    Public Function fAtualizaTipoDependESoclial() As Boolean
        On Error GoTo TrataErro
        
        Dim rc As ADODB.Recordset
        Dim sSql, sProcesso, sMsg, sNovoTipo As String
        
        sSql = "SELECT Count(*) As TotReg FROM TPDPESOC"
        sProcesso = ""
        sMsg = ""
        sNovoTipo = ""
                
        rc = CRRotinas.mHdlADO.Execute(sSql, , 0)
        
        ' The count is read only when a row exists and the value is not Null. Otherwise the remap
        ' proceeds.
        If Not rc.EOF And Not VB6VariantMethods.IsNull6(rc.Fields("TotReg").Value) Then
            If rc.Fields("TotReg").Value >= 12 Then
                GoTo TratarRetorno
            End If
        End If
           
        ' Null and '01' codes are excluded by the query and are never changed.
        sSql = "SELECT * FROM DEPENDENTE WHERE (Not depESTpDepESocial Is Null AND depESTpDepESocial <> '01')"
        rc = CRRotinas.mHdlADO.Execute(sSql, , 0)
        
        Do While Not rc.EOF
            
            sNovoTipo = ""
            
            ' Each code moves to the next number, e.g. '05' becomes '06' and '10' becomes '11'.
            ' Codes outside '02'–'10', such as '11', leave sNovoTipo empty and are not updated.
            ' Running this again would shift the codes again unless the TPDPESOC count check exits
            ' early.
            Select Case rc.Fields("depESTpDepESocial").Value
                Case "02"
                    sNovoTipo = "03"
                Case "03"
                    sNovoTipo = "04"
                Case "04"
                    sNovoTipo = "05"
                Case "05"
                    sNovoTipo = "06"
                Case "06"
                    sNovoTipo = "07"
                Case "07"
                    sNovoTipo = "08"
                Case "08"
                    sNovoTipo = "09"
                Case "09"
                    sNovoTipo = "10"
                Case "10"
                    sNovoTipo = "11"
            End Select
        
            If Trim(sNovoTipo) <> "" Then
                sSql = "UPDATE DEPENDENTE SET depESTpDepESocial = '" & sNovoTipo & "'"
                ' A dependent is identified by depCodPessoa plus depNroDepend, both appended
                ' unquoted as numbers.
                sSql = sSql & " WHERE depCodPessoa = " & rc.Fields("depCodPessoa").Value
                sSql = sSql & " AND depNroDepend = " & rc.Fields("depNroDepend").Value
                CRRotinas.mHdlADO.Execute(sSql)
            End If
            
            rc.MoveNext()
            VB6Methods.DoEvents6()
            
        Loop
        
        fAtualizaTipoDependESoclial = True
        
TratarRetorno:
        
        rc = Nothing
        
        Exit Function
        
TrataErro:
        sMsg = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sProcesso & vbCrLf & sSql
             
        If VB6Methods.MsgBox6(sMsg & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If
                
        fAtualizaTipoDependESoclial = False
        CRRotinas.mMsgErro = sMsg
        Resume TratarRetorno
        Resume
        
    End Function
    
    
    ''' <summary>
    ''' Fills blank or Null depESTpDepESocial values from TIPO_DEPEND. The lookup uses the
    ''' tdpESTpDepESocial of the row whose tdpTipoDepend equals the dependent's depTipoDepend. A
    ''' dependent is left unchanged if it already has a code, if no type matches, or if the matching
    ''' type's code is blank.
    ''' </summary>
    Public Function fAlimentaTipoDependESoclial() As Boolean
        On Error GoTo TrataErro
        
        Dim rc, rc0 As ADODB.Recordset
        Dim sSql, sProcesso, sMsg, sTpDepESocial As String
        
        sSql = "SELECT * FROM DEPENDENTE"
        sProcesso = ""
        sMsg = ""
        sTpDepESocial = ""
                
        rc = CRRotinas.mHdlADO.Execute(sSql, , 0)
        
        Do While Not rc.EOF
            
            If VB6VariantMethods.IsNull6(rc.Fields("depESTpDepESocial").Value) OrElse Trim(rc.Fields("depESTpDepESocial").Value) = "" Then
                sSql = "SELECT * FROM TIPO_DEPEND"
                sSql = sSql & " WHERE tdpTipoDepend='" & Replace(rc.Fields("depTipoDepend").Value & "", "'", "''") & "'"
                ' A lookup query runs only for dependents that need a code. Just the first
                ' matching TIPO_DEPEND row is read.
                rc0 = CRRotinas.mHdlADO.Execute(sSql, , 0)
                If Not rc0.EOF Then
                    If Not VB6VariantMethods.IsNull6(rc0.Fields("tdpESTpDepESocial").Value) AndAlso Trim(rc0.Fields("tdpESTpDepESocial").Value) <> "" Then
                        sSql = "UPDATE DEPENDENTE SET depESTpDepESocial = '" & Replace(rc0.Fields("tdpESTpDepESocial").Value & "", "'", "''") & "'"
                        sSql = sSql & " WHERE depCodPessoa = " & rc.Fields("depCodPessoa").Value
                        sSql = sSql & " AND depNroDepend = " & rc.Fields("depNroDepend").Value
                        CRRotinas.mHdlADO.Execute(sSql)
                    End If
                End If
                ' rc0 is closed after each lookup so the next dependent opens a fresh one.
                If Not rc0 Is Nothing AndAlso rc0.State <> ADODB.ObjectStateEnum.adStateClosed Then rc0.Close()
            End If
            
            rc.MoveNext()
            VB6Methods.DoEvents6()
            
        Loop
        
        fAlimentaTipoDependESoclial = True
        
TratarRetorno:
        
        ' Cleanup is reached from both the normal path and the error path. It closes either
        ' recordset only if it is still open.
        If Not rc Is Nothing AndAlso rc.State <> ADODB.ObjectStateEnum.adStateClosed Then rc.Close()
        If Not rc0 Is Nothing AndAlso rc0.State <> ADODB.ObjectStateEnum.adStateClosed Then rc0.Close()
        rc = Nothing
        rc0 = Nothing
        
        Exit Function
        
TrataErro:
        sMsg = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sProcesso & vbCrLf & sSql
              
        If VB6Methods.MsgBox6(sMsg & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If
                
        fAlimentaTipoDependESoclial = False
        CRRotinas.mMsgErro = sMsg
        Resume TratarRetorno
        Resume
        
    End Function

    ''' <summary>
    ''' Remaps dependent codes, returning early (result False) if TPDPESOC already has a row with
    ''' cadCodDetAssunto '15'. Several old codes collapse into one new code: '06', '07' and '08' all
    ''' become '04', and '09' and '12' both become '05'.
    ''' </summary>
    Public Function fAtualizaTipoDependESoclialV22() As Boolean
        On Error GoTo TrataErro
        
        Dim rc As ADODB.Recordset
        Dim sSql, sProcesso, sMsg, sNovoTipo As String
        
        sSql = "SELECT  * FROM TPDPESOC WHERE cadCodDetAssunto = '15'"
        sProcesso = ""
        sMsg = ""
        sNovoTipo = ""
                
        rc = CRRotinas.mHdlADO.Execute(sSql, , 0)
        
        If Not rc.EOF Then
            GoTo TratarRetorno
        End If
           
        ' Null and '01' codes are excluded. Codes '02', '03' and any unlisted value stay as they
        ' are because sNovoTipo remains empty.
        sSql = "SELECT * FROM DEPENDENTE WHERE (Not depESTpDepESocial Is Null AND depESTpDepESocial <> '01')"
        rc = CRRotinas.mHdlADO.Execute(sSql, , 0)
        
        Do While Not rc.EOF
            
            sNovoTipo = ""
            
            Select Case rc.Fields("depESTpDepESocial").Value
                Case "04"
                    sNovoTipo = "08"
                Case "05"
                    sNovoTipo = "03"
                Case "06"
                    sNovoTipo = "04"
                Case "07"
                    sNovoTipo = "04"
                Case "08"
                    sNovoTipo = "04"
                Case "09"
                    sNovoTipo = "05"
                Case "10"
                    sNovoTipo = "06"
                Case "11"
                    sNovoTipo = "07"
                Case "12"
                    sNovoTipo = "05"
            End Select
        
            If Trim(sNovoTipo) <> "" Then
                sSql = "UPDATE DEPENDENTE SET depESTpDepESocial = '" & sNovoTipo & "'"
                sSql = sSql & " WHERE depCodPessoa = " & rc.Fields("depCodPessoa").Value
                sSql = sSql & " AND depNroDepend = " & rc.Fields("depNroDepend").Value
                CRRotinas.mHdlADO.Execute(sSql)
            End If
            
            rc.MoveNext()
            VB6Methods.DoEvents6()
            
        Loop
        
        fAtualizaTipoDependESoclialV22 = True
        
TratarRetorno:
        
        rc = Nothing
        
        Exit Function
        
TrataErro:
        sMsg = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sProcesso & vbCrLf & sSql
             
        If VB6Methods.MsgBox6(sMsg & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If
                
        fAtualizaTipoDependESoclialV22 = False
        CRRotinas.mMsgErro = sMsg
        Resume TratarRetorno
        Resume
        
    End Function
    
    ''' <summary>
    ''' Remaps dependent codes, returning early (result False) if TPDPESOC already has a row with
    ''' cadCodDetAssunto '12'. The query excludes Null, '01', '02', '03' and '99'.
    ''' </summary>
    Public Function fAtualizaTipoDependESoclialV23() As Boolean
        On Error GoTo TrataErro
        
        Dim rc As ADODB.Recordset
        Dim sSql, sProcesso, sMsg, sNovoTipo As String
        
        sSql = "SELECT  * FROM TPDPESOC WHERE cadCodDetAssunto = '12'"
        sProcesso = ""
        sMsg = ""
        sNovoTipo = ""
                
        rc = CRRotinas.mHdlADO.Execute(sSql, , 0)
        
        If Not rc.EOF Then
            GoTo TratarRetorno
        End If
           
        sSql = "SELECT * FROM DEPENDENTE WHERE (Not depESTpDepESocial Is Null AND depESTpDepESocial <> '01'"
        sSql = sSql & " AND depESTpDepESocial <> '02' AND depESTpDepESocial <> '03'  AND depESTpDepESocial <> '99')"
        
        rc = CRRotinas.mHdlADO.Execute(sSql, , 0)
        
        Do While Not rc.EOF
            
            sNovoTipo = ""
            
            ' The new code is chosen from the value read for the current row. For example, a
            ' dependent read as '08' is set to '04', and one read as '04' is set to '06'. Unlisted
            ' codes such as '09' are left unchanged.
            Select Case rc.Fields("depESTpDepESocial").Value
                Case "05"
                    sNovoTipo = "09"
                Case "15"
                    sNovoTipo = "12"
                Case "07"
                    sNovoTipo = "11"
                Case "06"
                    sNovoTipo = "10"
                Case "04"
                    sNovoTipo = "06"
                Case "08"
                    sNovoTipo = "04"
            End Select
        
            If Trim(sNovoTipo) <> "" Then
                sSql = "UPDATE DEPENDENTE SET depESTpDepESocial = '" & sNovoTipo & "'"
                sSql = sSql & " WHERE depCodPessoa = " & rc.Fields("depCodPessoa").Value
                sSql = sSql & " AND depNroDepend = " & rc.Fields("depNroDepend").Value
                CRRotinas.mHdlADO.Execute(sSql)
            End If
            
            rc.MoveNext()
            VB6Methods.DoEvents6()
            
        Loop
        
        fAtualizaTipoDependESoclialV23 = True
        
TratarRetorno:
        
        rc = Nothing
        
        Exit Function
        
TrataErro:
        sMsg = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sProcesso & vbCrLf & sSql
             
        If VB6Methods.MsgBox6(sMsg & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If
                
        fAtualizaTipoDependESoclialV23 = False
        CRRotinas.mMsgErro = sMsg
        Resume TratarRetorno
        
    End Function
    
End Module
