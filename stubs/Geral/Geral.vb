' Stand-in for the maker's Geral library (ini, Base, AcessoDados), which can't be had.
' Only the members the program calls; AcessoDados runs the program's SQL on MariaDB through
' MySqlConnector, reading the SQL Server-style connection string's server, database and user.
Imports System.Data.Common
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports MySqlConnector

Namespace Geral

    ''' <summary>
    ''' An INI file: [section] headers and key=value lines.
    ''' </summary>
    Public Class ini
        Public Property FicheiroIni As String

        Public Function Ler(ByVal sSeccao As String, ByVal sChave As String) As String
            If Not File.Exists(FicheiroIni) Then Return ""
            Dim sActual As String = ""
            For Each sLinha As String In File.ReadAllLines(FicheiroIni)
                sLinha = sLinha.Trim()
                If sLinha.StartsWith("[") AndAlso sLinha.EndsWith("]") Then
                    sActual = sLinha.Substring(1, sLinha.Length - 2)
                ElseIf String.Equals(sActual, sSeccao, StringComparison.OrdinalIgnoreCase) AndAlso sLinha.Contains("=") Then
                    Dim iPos As Integer = sLinha.IndexOf("="c)
                    If String.Equals(sLinha.Substring(0, iPos).Trim(), sChave, StringComparison.OrdinalIgnoreCase) Then
                        Return sLinha.Substring(iPos + 1)
                    End If
                End If
            Next
            Return ""
        End Function

        Public Function Escrever(ByVal sSeccao As String, ByVal sChave As String, ByVal sValor As String) As Boolean
            Try
                Dim sPastaIni As String = Path.GetDirectoryName(FicheiroIni.Replace("\"c, Path.DirectorySeparatorChar))
                If sPastaIni <> "" Then Directory.CreateDirectory(sPastaIni)
                Dim linhas As New List(Of String)
                If File.Exists(FicheiroIni) Then linhas.AddRange(File.ReadAllLines(FicheiroIni))

                Dim iSeccao As Integer = linhas.FindIndex(Function(l) String.Equals(l.Trim(), "[" & sSeccao & "]", StringComparison.OrdinalIgnoreCase))
                If iSeccao < 0 Then
                    linhas.Add("[" & sSeccao & "]")
                    linhas.Add(sChave & "=" & sValor)
                Else
                    Dim i As Integer = iSeccao + 1
                    Do While i < linhas.Count AndAlso Not linhas(i).Trim().StartsWith("[")
                        Dim iPos As Integer = linhas(i).IndexOf("="c)
                        If iPos > 0 AndAlso String.Equals(linhas(i).Substring(0, iPos).Trim(), sChave, StringComparison.OrdinalIgnoreCase) Then
                            linhas(i) = sChave & "=" & sValor
                            File.WriteAllLines(FicheiroIni, linhas)
                            Return True
                        End If
                        i += 1
                    Loop
                    linhas.Insert(i, sChave & "=" & sValor)
                End If
                File.WriteAllLines(FicheiroIni, linhas)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function
    End Class

    Public Class Base
        ' AES with a fixed key; the Base64 text it gives never holds ";".
        Private Shared ReadOnly Chave As Byte() = SHA256.Create().ComputeHash(Encoding.UTF8.GetBytes("Geral.Base"))

        Private Shared Function Cifra() As Aes
            Dim oAes As Aes = Aes.Create()
            oAes.Key = Chave
            oAes.IV = New Byte(15) {}
            Return oAes
        End Function

        Public Function Encripta(ByVal sTexto As String) As String
            Dim bytes As Byte() = Encoding.UTF8.GetBytes(sTexto)
            Using oAes As Aes = Cifra()
                Return Convert.ToBase64String(oAes.CreateEncryptor().TransformFinalBlock(bytes, 0, bytes.Length))
            End Using
        End Function

        Public Function Desencripta(ByVal sTexto As String) As String
            Dim bytes As Byte() = Convert.FromBase64String(sTexto)
            Using oAes As Aes = Cifra()
                Return Encoding.UTF8.GetString(oAes.CreateDecryptor().TransformFinalBlock(bytes, 0, bytes.Length))
            End Using
        End Function

        ''' <summary>
        ''' Builds the connection string in FrmNovaEmpresa's form and says whether that database opens.
        ''' </summary>
        Public Function LigacaoBaseDados(ByRef sCon As String, ByVal sServidor As String, ByVal sUtilizador As String, ByVal sPassword As String, ByVal sBD As String, ByVal sFicheiroIni As String) As Boolean
            sCon = "Data Source=" & sServidor.Trim & ";Initial Catalog=" & sBD.Trim & ";persist security info=True; Application Name=" & Reflection.Assembly.GetEntryAssembly()?.GetName().Name & ";User ID=" & sUtilizador.Trim & ";Password=" & sPassword.Trim
            Try
                Using ligacao As MySqlConnection = AcessoDados.NovaLigacao(sCon)
                    ligacao.Open()
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function
    End Class

    Public Class AcessoDados
        Public Property ConectionString As String

        ''' <summary>
        ''' Maps the SQL Server-style connection string onto MariaDB.
        ''' </summary>
        Friend Shared Function NovaLigacao(ByVal sCon As String) As MySqlConnection
            Dim sql As New DbConnectionStringBuilder With {.ConnectionString = sCon}
            Dim maria As New MySqlConnectionStringBuilder With {.CharacterSet = "utf8mb4"}
            maria.Server = CStr(sql("Data Source"))
            maria.Database = CStr(sql("Initial Catalog"))
            maria.UserID = CStr(sql("User ID"))
            maria.Password = CStr(sql("Password"))
            Return New MySqlConnection(maria.ConnectionString)
        End Function

        Public Function DataTable_Get(ByVal sSql As String) As DataTable
            Dim dt As New DataTable
            Using ligacao As MySqlConnection = NovaLigacao(ConectionString)
                Using adaptador As New MySqlDataAdapter(sSql, ligacao)
                    adaptador.Fill(dt)
                End Using
            End Using
            Return dt
        End Function

        ''' <summary>
        ''' Saves the changed rows of a table read with the same SELECT.
        ''' </summary>
        Public Function DataTable_Set(ByVal dt As DataTable, ByVal sSql As String) As Boolean
            Try
                Using ligacao As MySqlConnection = NovaLigacao(ConectionString)
                    Using adaptador As New MySqlDataAdapter(sSql, ligacao)
                        Using construtor As New MySqlCommandBuilder(adaptador)
                            adaptador.Update(dt)
                        End Using
                    End Using
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Runs every statement in one transaction: all or none.
        ''' </summary>
        Public Function ExecutaSqlEmTransacao(ByVal lista As List(Of String)) As Boolean
            Using ligacao As MySqlConnection = NovaLigacao(ConectionString)
                ligacao.Open()
                Using transacao As MySqlTransaction = ligacao.BeginTransaction()
                    Try
                        For Each sSql As String In lista
                            Using comando As New MySqlCommand(sSql, ligacao, transacao)
                                comando.ExecuteNonQuery()
                            End Using
                        Next
                        transacao.Commit()
                        Return True
                    Catch ex As Exception
                        transacao.Rollback()
                        Return False
                    End Try
                End Using
            End Using
        End Function
    End Class

End Namespace
