Imports Geral
''' <summary>
''' Reads and writes accounting data by building SQL text and running it through AcessoDados. It
''' serves lookup lists of journals, document types and accounts, single-record reads by code,
''' counters for the highest register and internal numbers, and inserts of header rows into RsMov
''' and line rows into LnMov. Every method creates its own AcessoDados pointed at
''' mySession.ConnectionString, so no connection state is kept between calls. Text values are
''' embedded with their single quotes doubled, and decimal commas in amounts are turned into points
''' before sending. The Lista methods catch exceptions and return Nothing, while the Ler and Grava
''' methods let failures from AcessoDados reach the caller.
''' </summary>
Public Class Cl_RecPag

    ''' <summary>
    ''' Lista de diarios
    ''' </summary>
    Public Function ListaDiarios() As DataTable
        Dim dts As New DataTable
        Dim sSql As String = String.Empty
        ' The aliases Código and Descrição become the column names of the returned table, so any
        ' caller reading columns by name must use these aliases rather than Dr and Descr.
        sSql = "SELECT Dr AS Código, Descr as Descrição FROM DrLan "

        Try
            Dim ObjDados As New AcessoDados
            ObjDados.ConectionString = mySession.ConnectionString
            dts = ObjDados.DataTable_Get(sSql)
            ObjDados = Nothing
        Catch ex As Exception
            ' On any failure the caller gets Nothing instead of a table, so it must check for
            ' Nothing before touching Rows.
            dts = Nothing
        End Try

        Return dts
    End Function

    Public Function ListaDocumentos() As DataTable
        Dim dts As New DataTable
        Dim sSql As String = String.Empty
        sSql = "SELECT TDoc AS Código, Descr as Descrição FROM TpDoc "

        Try
            Dim ObjDados As New AcessoDados
            ObjDados.ConectionString = mySession.ConnectionString
            dts = ObjDados.DataTable_Get(sSql)
            ObjDados = Nothing
        Catch ex As Exception
            dts = Nothing
        End Try

        Return dts
    End Function
    ''' <summary>
    '''  FAZ LEITURA DA TABELA 
    ''' </summary>
    Public Function LerDiario(ByVal sCodigo As String) As DataTable
        Dim sSql As String = String.Empty
        Dim dt As DataTable
        sSql = "SELECT DR, "
        sSql = sSql & " Descr as Descrição,TLan"
        sSql = sSql & " From DrLan"
        ' The N prefix marks a Unicode literal, and doubling each single quote keeps the code
        ' inside it, so a code a'b is sent as N'a''b'.
        sSql = sSql & " WHERE (DR = N'" & Replace(sCodigo, "'", "''") & "')"

        ' Unlike ListaDiarios there is no Try here, so an error raised by DataTable_Get propagates
        ' to the caller.
        Dim ObjDados As New AcessoDados
        ObjDados.ConectionString = mySession.ConnectionString
        dt = ObjDados.DataTable_Get(sSql)
        ObjDados = Nothing

        Return dt
    End Function

    Public Function LerDocumento(ByVal sCodigo As String) As DataTable
        Dim sSql As String = String.Empty
        Dim dt As DataTable
        sSql = "SELECT TDoc, "
        sSql = sSql & " Descr as Descrição"
        sSql = sSql & " From TpDoc"
        ' Same lookup as LerDiario but against TpDoc; the returned columns are TDoc and Descrição.
        sSql = sSql & " WHERE (TDoc = N'" & Replace(sCodigo, "'", "''") & "')"

        Dim ObjDados As New AcessoDados
        ObjDados.ConectionString = mySession.ConnectionString
        dt = ObjDados.DataTable_Get(sSql)
        ObjDados = Nothing

        Return dt
    End Function
    ''' <summary>
    ''' Lista das contas
    ''' </summary>
    Public Function ListaContas() As DataTable
        Dim dts As New DataTable
        Dim sSql As String = String.Empty
        sSql = "SELECT CConta AS Código, Descr as Descrição FROM Conta "

        Try
            Dim ObjDados As New AcessoDados
            ObjDados.ConectionString = mySession.ConnectionString
            dts = ObjDados.DataTable_Get(sSql)
            ObjDados = Nothing
        Catch ex As Exception
            dts = Nothing
        End Try

        Return dts
    End Function

    Public Function LerConta(ByVal sCodigo As String) As DataTable
        Dim sSql As String = String.Empty
        Dim dt As DataTable
        sSql = "SELECT CConta, "
        sSql = sSql & " Descr as Descrição"
        sSql = sSql & " From Conta"
        ' Returns at most the account code and its description; LerAcConta is the variant that
        ' returns every column and also filters on Cntb.
        sSql = sSql & " WHERE (CConta = N'" & Replace(sCodigo, "'", "''") & "')"

        Dim ObjDados As New AcessoDados
        ObjDados.ConectionString = mySession.ConnectionString
        dt = ObjDados.DataTable_Get(sSql)
        ObjDados = Nothing

        Return dt
    End Function

    ''' <summary>
    '''  FAZ LEITURA DA TABELA 
    ''' </summary>
    Public Function LerTerceiro(ByVal sNif As String) As DataTable
        Dim sSql As String = String.Empty
        Dim dt As DataTable
        sSql = "SELECT * "
        sSql = sSql & " From Terce"
        ' The third party is located by its CIFis column and every column of Terce is returned.
        sSql = sSql & " WHERE (CIFis = N'" & Replace(sNif, "'", "''") & "')"

        Dim ObjDados As New AcessoDados
        ObjDados.ConectionString = mySession.ConnectionString
        dt = ObjDados.DataTable_Get(sSql)
        ObjDados = Nothing

        Return dt
    End Function
    Public Function LerMovimento(ByVal iVia As Int16) As DataTable
        Dim sSql As String = String.Empty
        Dim dt As DataTable
        sSql = "SELECT * "
        sSql = sSql & " From LnMov"
        ' iVia is an Int16, so concatenation yields bare digits without quotes, e.g. 3 gives WHERE
        ' (Via = 3).
        sSql = sSql & " WHERE (Via = " & iVia & ")"

        Dim ObjDados As New AcessoDados
        ObjDados.ConectionString = mySession.ConnectionString
        dt = ObjDados.DataTable_Get(sSql)
        ObjDados = Nothing

        Return dt
    End Function

    ''' <summary>
    ''' Builds one INSERT per row of dtIn and hands the whole list to ExecutaSqlEmTransacao, so the
    ''' Boolean describes the batch as a unit. Every column read below must exist in dtIn with that
    ''' name, otherwise the row indexer throws before any SQL runs.
    ''' </summary>
    Public Function GravaMovimento(ByVal dtIn As DataTable) As Boolean
        Dim sSql As String = String.Empty
        Dim Resultado As Boolean = False
        Dim listsql As New List(Of String)
        For Each dr As DataRow In dtIn.Rows
            sSql = " INSERT INTO LnMov "
            ' The column list and the VALUES built below are matched by position only; adding or
            ' moving a column means adding or moving its value at the same place.
            sSql = sSql & " (Via,Nreg,Nlin,Cntb ,CConta,NMes,Data,EDeRic,TDoc,NDoc,DatD,D_C,ValM,Moe,Val,TemCC,CopGrav,DatGrav,CIFis,IvaRg,EFis,TxIva,ValIvaM,ValIva,ValIncM,ValInc, "
            sSql = sSql & " CContaInc, DEIL, IncIR, AnoR, IncIS, LiqIS, ComIS, LocIS,TACP, TMRg, CMRg, NPRg, NMesRec, Guid, Obs, RICDRCntb, RICDRCConta, RICDRDatD, RICDRTDoc, RICDRNDoc, AnoMesDocRg, ValIvaNDedM, ValIvaNDed, "
            sSql = sSql & " TemIvaNDedInc, ValM_D, ValM_C, CPais) "
            sSql = sSql & " VALUES "

            ' Via, NReg and NLin are appended unquoted, relying on the default text conversion of
            ' the row values.
            sSql = sSql & "(" & dr("Via") & " ,"
            sSql = sSql & dr("NReg") & " ,"
            sSql = sSql & dr("NLin") & " ,"
            sSql = sSql & "'" & TextoSql(dr("Cntb")) & "' ,"

            sSql = sSql & "'" & TextoSql(dr("CConta")) & "' ,"

            sSql = sSql & dr("NMes") & " ,"

            ' Dates are sent as yyyy-MM-dd text so the database receives the same pattern whatever
            ' the regional settings of the machine.
            sSql = sSql & "'" & Format(dr("Data"), "yyyy-MM-dd") & "' ,"
            ' EDeRic is always inserted as 0; dtIn is not consulted for it.
            sSql = sSql & " 0, "
            sSql = sSql & dr("TDoc") & " ,"

            sSql = sSql & "'" & TextoSql(dr("NDoc")) & "' ,"

            sSql = sSql & "'" & Format(dr("DatD"), "yyyy-MM-dd") & "' ,"
            sSql = sSql & "'" & TextoSql(dr("D_C")) & "' ,"

            ' Amounts may carry a decimal comma from the regional format; Replace turns 12,50 into
            ' 12.50, which is then sent quoted for the database to convert.
            sSql = sSql & "'" & TextoSql(Replace(dr("ValM"), ",", ".")) & "', "

            sSql = sSql & "'" & TextoSql(dr("Moe")) & "' ,"

            sSql = sSql & "'" & TextoSql(Replace(dr("Val"), ",", ".")) & "', "
            ' TemCC is always inserted as 0.
            sSql = sSql & " 0,"

            sSql = sSql & "'" & TextoSql(dr("COpGrav")) & "' ,"

            ' DatGrav keeps its time part, using a 24-hour clock so afternoon values are not
            ' ambiguous.
            sSql = sSql & "'" & Format(dr("DatGrav"), "yyyy-MM-dd HH:mm:ss") & "' ,"

            sSql = sSql & "'" & TextoSql(dr("CIFis")) & "' ,"
            sSql = sSql & "'" & TextoSql(dr("IvaRg")) & "' ,"
            sSql = sSql & "'" & TextoSql(dr("EFis")) & "' ,"

            ' TxIva is appended unquoted, so its text form must already be a valid SQL number; no
            ' comma replacement is applied here.
            sSql = sSql & dr("TxIva") & " ,"

            sSql = sSql & "'" & TextoSql(Replace(dr("ValIvaM"), ",", ".")) & "', "

            sSql = sSql & "'" & TextoSql(Replace(dr("ValIva"), ",", ".")) & "', "

            sSql = sSql & "'" & TextoSql(Replace(dr("ValIncM"), ",", ".")) & "', "

            sSql = sSql & "'" & TextoSql(Replace(dr("ValInc"), ",", ".")) & "', "

            sSql = sSql & "'" & TextoSql(dr("CContaInc")) & "' ,"

            sSql = sSql & "'" & TextoSql(dr("DEIL")) & "' ,"

            sSql = sSql & "'" & TextoSql(Replace(dr("IncIR"), ",", ".")) & "', "

            sSql = sSql & dr("AnoR") & " ,"

            sSql = sSql & "'" & TextoSql(Replace(dr("IncIS"), ",", ".")) & "', "

            sSql = sSql & "'" & TextoSql(Replace(dr("LiqIS"), ",", ".")) & "', "

            sSql = sSql & "'" & TextoSql(Replace(dr("ComIS"), ",", ".")) & "', "

            sSql = sSql & "'" & TextoSql(dr("LocIS")) & "' ,"
            sSql = sSql & "'" & TextoSql(dr("TACP")) & "' ,"

            sSql = sSql & dr("TMRg") & " ,"
            sSql = sSql & dr("CMRg") & " ,"
            sSql = sSql & "'" & TextoSql(dr("NPRg")) & "' ,"
            sSql = sSql & dr("NMesRec") & " ,"

            sSql = sSql & "'" & TextoSql(dr("GUID")) & "' ,"
            ' Obs is quoted with the same doubling as TextoSql, applied directly to its ToString.
            sSql = sSql & "'" & Replace(dr("Obs").ToString(), "'", "''") & "' ,"

            sSql = sSql & "'" & TextoSql(dr("RICDRCntb")) & "' ,"
            sSql = sSql & "'" & TextoSql(dr("RICDRCConta")) & "' ,"

            ' RICDRDatD is always inserted as NULL; any value in the row is ignored.
            sSql = sSql & " null ,"

            sSql = sSql & dr("RICDRTDoc") & " ,"
            sSql = sSql & "'" & TextoSql(dr("RICDRNDoc")) & "' ,"
            sSql = sSql & "'" & TextoSql(dr("AnoMesDocRg")) & "' ,"

            sSql = sSql & "'" & TextoSql(Replace(dr("ValIvaNDedM"), ",", ".")) & "', "

            sSql = sSql & "'" & TextoSql(Replace(dr("ValIvaNded"), ",", ".")) & "', "
            ' TemIvaNDedInc is always inserted as 0.
            sSql = sSql & "0 ,"

            sSql = sSql & "'" & TextoSql(Replace(dr("ValM_D"), ",", ".")) & "', "

            sSql = sSql & "'" & TextoSql(Replace(dr("ValM_C"), ",", ".")) & "', "

            sSql = sSql & "'" & TextoSql(dr("CPais")) & "' )"

            listsql.Add(sSql)
        Next

        Dim ObjDados As New AcessoDados
        ObjDados.ConectionString = mySession.ConnectionString
        ' All lines go in a single call, so they share one transaction and the caller only learns
        ' overall success or failure.
        Resultado = ObjDados.ExecutaSqlEmTransacao(listsql)
        ObjDados = Nothing
        Return Resultado

    End Function


    ''' <summary>
    ''' Returns one row with column N holding the highest NReg in RsMov, or 0 when the table is
    ''' empty because of coalesce; N + 1 is the first value above every existing NReg.
    ''' </summary>
    Public Function LerProximoNReg() As DataTable
        Dim sSql As String = String.Empty
        Dim dt As DataTable
        sSql = "SELECT  coalesce( max(NReg),0) as N "
        sSql = sSql & " From RsMov"

        Dim ObjDados As New AcessoDados
        ObjDados.ConectionString = mySession.ConnectionString
        dt = ObjDados.DataTable_Get(sSql)
        ObjDados = Nothing


        Return dt
    End Function

    Public Function LerCab(ByVal lRegisto As Int64) As DataTable
        Dim sSql As String = String.Empty
        Dim dt As DataTable
        sSql = "SELECT * "
        sSql = sSql & " From RsMov"
        ' lRegisto is an Int64, so the value is appended as plain digits.
        sSql = sSql & " WHERE (Nreg = " & lRegisto & ")"
        Dim ObjDados As New AcessoDados
        ObjDados.ConectionString = mySession.ConnectionString
        dt = ObjDados.DataTable_Get(sSql)
        ObjDados = Nothing

        Return dt
    End Function

    ''' <summary>
    ''' Same batching as GravaMovimento, applied to RsMov header rows; every row of dtIn becomes one
    ''' INSERT within a single transaction call.
    ''' </summary>
    Public Function GravaCab(ByVal dtIn As DataTable) As Boolean
        Dim sSql As String = String.Empty
        Dim Resultado As Boolean = False
        Dim listsql As New List(Of String)
        For Each dr As DataRow In dtIn.Rows
            sSql = " INSERT INTO RsMov "
            sSql = sSql & " (NReg,DR,NInt,Cntb ,NMes,Data,TLan,Descr,EDeRic,Cntb_D,Cntb_C,Anali_D,Anali_C, "
            sSql = sSql & " TDoc1,NDoc1,DatCria,COpCria,GID,"
            sSql = sSql & " DBTS, DatD1, Anul) "
            sSql = sSql & " VALUES "


            sSql = sSql & "(" & dr("NReg") & " ,"
            ' DR and NInt are numeric and go in unquoted.
            sSql = sSql & dr("DR") & " ,"
            sSql = sSql & dr("NInt") & " ,"
            sSql = sSql & "'" & TextoSql(dr("Cntb")) & "' ,"

            sSql = sSql & dr("NMes") & " ,"

            sSql = sSql & "'" & Format(dr("Data"), "yyyy-MM-dd") & "' ,"

            sSql = sSql & "'" & TextoSql(dr("TLan")) & "' ,"
            ' Descr is free text, so its quotes are doubled just like the TextoSql values.
            sSql = sSql & "'" & Replace(dr("Descr").ToString(), "'", "''") & "' ,"
            ' EDeRic is always inserted as 0 for headers as well.
            sSql = sSql & " 0 ,"

            ' The debit and credit totals get the same comma-to-point conversion as the line
            ' amounts.
            sSql = sSql & "'" & TextoSql(Replace(dr("Cntb_D"), ",", ".")) & "', "
            sSql = sSql & "'" & TextoSql(Replace(dr("Cntb_C"), ",", ".")) & "', "
            sSql = sSql & "'" & TextoSql(Replace(dr("Anali_D"), ",", ".")) & "', "
            sSql = sSql & "'" & TextoSql(Replace(dr("Anali_C"), ",", ".")) & "', "

            sSql = sSql & dr("TDoc1") & " ,"

            sSql = sSql & "'" & TextoSql(dr("NDoc1")) & "' ,"

            sSql = sSql & "'" & Format(dr("DatCria"), "yyyy-MM-dd HH:mm:ss") & "' ,"

            sSql = sSql & "'" & TextoSql(dr("COpCria")) & "' ,"

            sSql = sSql & "'" & TextoSql(dr("GID")) & "' ,"


            ' DBTS keeps date and time, while DatD1 on the next line keeps only the date.
            sSql = sSql & "'" & Format(dr("DBTS"), "yyyy-MM-dd HH:mm:ss") & "' ,"
            sSql = sSql & "'" & Format(dr("DatD1"), "yyyy-MM-dd") & "' ,"

            ' Anul is always inserted as 0, so every new header starts with that value.
            sSql = sSql & " 0 )"

            listsql.Add(sSql)
        Next

        Dim ObjDados As New AcessoDados
        ObjDados.ConectionString = mySession.ConnectionString
        Resultado = ObjDados.ExecutaSqlEmTransacao(listsql)
        ObjDados = Nothing
        Return Resultado

    End Function

    ''' <summary>
    ''' Highest NInt for one journal within one month, e.g. journal 2, month 5 with NInt values 1, 2
    ''' and 7 gives N = 7; no matching rows gives 0.
    ''' </summary>
    Public Function LerProximoNDiarMensal(ByVal iDiario As Int16, ByVal iMes As Int16) As DataTable
        Dim sSql As String = String.Empty
        Dim dt As DataTable

        sSql = "SELECT  coalesce(max(NInt),0) as N  "
        sSql = sSql & " From RsMov"
        sSql = sSql & " Where DR=" & iDiario & " and NMes=" & iMes & " "


        Dim ObjDados As New AcessoDados
        ObjDados.ConectionString = mySession.ConnectionString
        dt = ObjDados.DataTable_Get(sSql)
        ObjDados = Nothing

        Return dt
    End Function
    ''' <summary>
    ''' Same as the monthly version but across all months of the journal, so the counter does not
    ''' restart per month.
    ''' </summary>
    Public Function LerProximoNDiarAnual(ByVal iDiario As Int16) As DataTable
        Dim sSql As String = String.Empty
        Dim dt As DataTable

        sSql = "SELECT  coalesce(max(NInt),0) as N  "
        sSql = sSql & " From RsMov"
        sSql = sSql & " Where DR=" & iDiario & "  "


        Dim ObjDados As New AcessoDados
        ObjDados.ConectionString = mySession.ConnectionString
        dt = ObjDados.DataTable_Get(sSql)
        ObjDados = Nothing

        Return dt
    End Function
    Public Function LerAcConta(ByVal sConta As String) As DataTable
        Dim sSql As String = String.Empty
        Dim dt As DataTable
        sSql = "SELECT * "
        sSql = sSql & " From Conta"
        ' Besides the account code, only rows with Cntb equal to G are returned; this literal has
        ' no N prefix.
        sSql = sSql & " WHERE (CConta = '" & Replace(sConta, "'", "''") & "' and Cntb='G')"

        Dim ObjDados As New AcessoDados
        ObjDados.ConectionString = mySession.ConnectionString
        dt = ObjDados.DataTable_Get(sSql)
        ObjDados = Nothing

        Return dt
    End Function

    ''' <summary>
    ''' The SELECT repeats LerAcConta's filter on CConta and Cntb='G' and is handed to DataTable_Set
    ''' together with dtIn; unlike the other methods, the AcessoDados reference is not cleared here.
    ''' </summary>
    Public Function GravaAc(ByVal dtIn As DataTable, ByVal sConta As String) As Boolean
        Dim sSql As String = String.Empty
        Dim Resultado As Boolean = False

        sSql = "SELECT * "
        ' The trailing space after SELECT * keeps the text valid even though From Conta has no
        ' leading space.
        sSql = sSql & "From Conta"
        sSql = sSql & " WHERE (CConta = N'" & Replace(sConta, "'", "''") & "' and Cntb='G')"

        Dim ObjDados As New AcessoDados
        ObjDados.ConectionString = mySession.ConnectionString
        Resultado = ObjDados.DataTable_Set(dtIn, sSql)
        Return Resultado
    End Function
    ''' <summary>
    ''' Looks for an existing header in the same journal with the same document type and number in
    ''' TDoc1 and NDoc1.
    ''' </summary>
    Public Function LerExisteCab(ByVal iDiario As Int16, ByVal iTdoc As Int16, ByVal sDoc As String) As DataTable
        Dim sSql As String = String.Empty
        Dim dt As DataTable
        sSql = "SELECT * "
        sSql = sSql & " From RsMov"
        sSql = sSql & " WHERE (DR = " & iDiario & " and TDoc1=" & iTdoc & " and NDoc1='" & Replace(sDoc, "'", "''") & "' )"

        Dim ObjDados As New AcessoDados
        ObjDados.ConectionString = mySession.ConnectionString
        dt = ObjDados.DataTable_Get(sSql)
        ObjDados = Nothing

        Return dt

    End Function
    ''' <summary>
    ''' Reads the Valor stored for the ParEmp parameter NIntMensal; nothing here interprets that
    ''' value.
    ''' </summary>
    Public Function LerTipoNumero() As DataTable
        Dim sSql As String = String.Empty
        Dim dt As DataTable
        sSql = "SELECT Valor "
        sSql = sSql & " FROM ParEmp where CPar='NIntMensal' "
        Dim ObjDados As New AcessoDados
        ObjDados.ConectionString = mySession.ConnectionString
        dt = ObjDados.DataTable_Get(sSql)
        ObjDados = Nothing

        Return dt

    End Function

    ''' <summary>
    ''' Runs the same query as LerConta and returns the same two columns.
    ''' </summary>
    Public Function LerContaTrans(ByVal sCodigo As String) As DataTable
        Dim sSql As String = String.Empty
        Dim dt As DataTable
        sSql = "SELECT CConta, "
        sSql = sSql & " Descr as Descrição"
        sSql = sSql & " From Conta"
        sSql = sSql & " WHERE (CConta = N'" & Replace(sCodigo, "'", "''") & "')"

        Dim ObjDados As New AcessoDados
        ObjDados.ConectionString = mySession.ConnectionString
        dt = ObjDados.DataTable_Get(sSql)
        ObjDados = Nothing

        Return dt
    End Function

    ''' <summary>
    ''' Convert.ToString turns Nothing and DBNull into an empty string, then each single quote is
    ''' doubled, so a'b becomes a''b and a missing value becomes an empty literal.
    ''' </summary>
    Private Shared Function TextoSql(ByVal valor As Object) As String
        Return Replace(Convert.ToString(valor), "'", "''")
    End Function


End Class
