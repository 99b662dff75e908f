''' <summary>
''' Shared routines for the company list file and for lenient number conversion. CarregaEmpresas
''' finds the common folder in the per-user settings file, asking for it on first use, and reads
''' every record line. GravaEmpresa appends one record line to that file in a given folder.
''' TransformaEmDouble turns any convertible value into a Double, with 0 as the fallback.
''' </summary>
Module RotinasComuns
    ''' <summary>
    ''' All four arrays keep index 0 as an empty placeholder, with records at 1 to n. sRegistos is
    ''' not resized until a record is read, so with no records the caller's array comes back
    ''' unchanged.
    ''' </summary>
    Public Sub CarregaEmpresas(ByRef sPasta As String, ByRef Param() As String, ByRef sRegistos() As String, ByRef sEmpresas() As String)
        Dim TextLine As String
        Dim sVar() As String

        ReDim Param(0)
        ReDim sEmpresas(0)

        Dim key As String = "BancosCALVITOR"
        Dim sFicheiroINI As String
        sFicheiroINI = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) & "\Lorveno\" & key & ".isi"

        Dim isiClass As New Geral.ini
        isiClass.FicheiroIni = sFicheiroINI

        sPasta = isiClass.Ler("Diversos", "PastaComum")
        If sPasta = "" Then
            ' Asks again until a non-empty folder is given; InputBox returns an empty string on
            ' Cancel, so cancelling also repeats the prompt. A trailing backslash is added, e.g.
            ' "C:\Dados" becomes "C:\Dados\", so a file name can be appended.
            Do While sPasta = ""
                sPasta = InputBox("Pasta", "Pasta Comum")
                If sPasta <> "" AndAlso Mid(sPasta, Len(sPasta), 1) <> "\" Then
                    sPasta = sPasta & "\"
                End If
            Loop
            If Not System.IO.Directory.Exists(sPasta) Then
                System.IO.Directory.CreateDirectory(sPasta)
            End If
            isiClass.Escrever("Diversos", "PastaComum", sPasta)
            isiClass = Nothing

        Else
            ' The stored value gets the same trailing-backslash normalisation.
            If Mid(sPasta, Len(sPasta), 1) <> "\" Then
                sPasta = sPasta & "\"
            End If
        End If

        Dim sEmp As String
        sEmp = sPasta & "isi_Empresas_Bancos_CALVITOR.txt"

        Dim Ct As Int32 = 0

        If Not System.IO.File.Exists(sEmp) Then
            ' Creates an empty file and disposes it at once, so the reader below can open it and
            ' simply finds no records.
            System.IO.File.Create(sEmp).Dispose()

        End If

        Using objReader As New System.IO.StreamReader(sEmp, System.Text.Encoding.UTF8)

            Do
                TextLine = objReader.ReadLine
                ' Comparing with "" skips blank lines and also the Nothing returned at end of
                ' file, so Ct counts only non-blank lines.
                If TextLine > "" Then
                    Ct = Ct + 1
                    sVar = Split(TextLine, ";;")
                    ReDim Preserve Param(Ct)
                    ReDim Preserve sRegistos(Ct)
                    ReDim Preserve sEmpresas(Ct)
                    ' Param gets field 1 and sEmpresas gets field 5, while sRegistos keeps the
                    ' whole line for the caller to split.
                    Param(Ct) = sVar(1)
                    sEmpresas(Ct) = sVar(5)
                    sRegistos(Ct) = TextLine
                End If
            Loop Until TextLine Is Nothing
        End Using
    End Sub

    Public Sub GravaEmpresa(ByVal sEmp As String, sPasta As String)
        Dim sCaminho As String

        sCaminho = sPasta.Trim & "isi_Empresas_Bancos_CALVITOR.txt"
        ' True opens in append mode and creates the file if absent. sPasta must end with a
        ' backslash, as CarregaEmpresas returns it, and vbNewLine ends each record line.
        Using writer As New IO.StreamWriter(sCaminho, True)
            writer.Write(sEmp & vbNewLine)
        End Using
    End Sub

    Public Function TransformaEmDouble(ByRef valor As Object) As Double
        Dim res As Double = 0

        Try
            res = Convert.ToDouble(valor)
        Catch ex As Exception
            res = 0
        End Try

        Return res
    End Function

End Module
