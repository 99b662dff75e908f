' Stand-in for SQL Server's login, so that FrmNovaEmpresa's SqlConnection.Open can be tested here:
' a TDS listener on this machine's loopback that answers the pre-login (no encryption) and the
' LOGIN7, checks the login by opening the named database on MariaDB with the same user and
' password, and answers a login acknowledgement or a login-failed error. It serves nothing else.
' Usage: SqlServer.exe [port, 1433] [MariaDB server, localhost]
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Module Program

    Private sMariaDB As String = "localhost"

    Sub Main(ByVal args As String())
        Dim iPorta As Integer = If(args.Length > 0, CInt(args(0)), 1433)
        If args.Length > 1 Then sMariaDB = args(1)
        Dim escuta As New TcpListener(IPAddress.Loopback, iPorta)
        escuta.Start()
        Console.WriteLine("SQL Server login stand-in on 127.0.0.1:" & iPorta & ", checking logins on MariaDB at " & sMariaDB)
        Do
            Dim cliente As TcpClient = escuta.AcceptTcpClient()
            Dim t As New Thread(Sub() Atende(cliente)) With {.IsBackground = True}
            t.Start()
        Loop
    End Sub

    Private Sub Atende(ByVal cliente As TcpClient)
        Try
            Using cliente
                Dim fluxo As NetworkStream = cliente.GetStream()
                Dim tipo As Byte
                Dim dados As Byte() = LerMensagem(fluxo, tipo)
                If tipo <> &H12 Then Exit Sub
                Enviar(fluxo, &H4, RespostaPreLogin())

                dados = LerMensagem(fluxo, tipo)
                If tipo <> &H10 Then Exit Sub
                Dim sUtilizador As String = Campo(dados, 40, False)
                Dim sPassword As String = Campo(dados, 44, True)
                Dim sBD As String = Campo(dados, 68, False)
                Dim sCon As String = ""
                If New Geral.Base().LigacaoBaseDados(sCon, sMariaDB, sUtilizador, sPassword, sBD, "") Then
                    Enviar(fluxo, &H4, LoginAceite(dados, sBD))
                    ' The connection stays open (the client pools it) until the client closes it.
                    Do While fluxo.Read(New Byte(4095) {}, 0, 4096) > 0
                    Loop
                Else
                    Enviar(fluxo, &H4, LoginRecusado(sUtilizador))
                End If
            End Using
        Catch ex As IOException
        End Try
    End Sub

    ''' <summary>
    ''' Reads the packets of one message: an 8-byte header (type, status, big-endian length) each.
    ''' </summary>
    Private Function LerMensagem(ByVal fluxo As Stream, ByRef tipo As Byte) As Byte()
        Dim mensagem As New MemoryStream
        Dim cabecalho(7) As Byte
        Do
            LerTudo(fluxo, cabecalho)
            tipo = cabecalho(0)
            Dim corpo(cabecalho(2) * 256 + cabecalho(3) - 9) As Byte
            LerTudo(fluxo, corpo)
            mensagem.Write(corpo, 0, corpo.Length)
        Loop Until (cabecalho(1) And 1) = 1
        Return mensagem.ToArray()
    End Function

    Private Sub LerTudo(ByVal fluxo As Stream, ByVal buffer As Byte())
        Dim iLidos As Integer = 0
        Do While iLidos < buffer.Length
            Dim n As Integer = fluxo.Read(buffer, iLidos, buffer.Length - iLidos)
            If n = 0 Then Throw New IOException("closed")
            iLidos += n
        Loop
    End Sub

    Private Sub Enviar(ByVal fluxo As Stream, ByVal tipo As Byte, ByVal corpo As Byte())
        Dim iTamanho As Integer = corpo.Length + 8
        fluxo.Write({tipo, CByte(1), CByte(iTamanho \ 256), CByte(iTamanho Mod 256), CByte(0), CByte(0), CByte(1), CByte(0)}, 0, 8)
        fluxo.Write(corpo, 0, corpo.Length)
    End Sub

    ''' <summary>
    ''' A LOGIN7 text field: offset and length (in characters) at iPos; the password's bytes are
    ''' XORed with 0xA5 and their nibbles swapped by the protocol.
    ''' </summary>
    Private Function Campo(ByVal dados As Byte(), ByVal iPos As Integer, ByVal bPassword As Boolean) As String
        Dim iInicio As Integer = BitConverter.ToUInt16(dados, iPos)
        Dim bytes As Byte() = dados.Skip(iInicio).Take(BitConverter.ToUInt16(dados, iPos + 2) * 2).ToArray()
        If bPassword Then
            For i As Integer = 0 To bytes.Length - 1
                Dim b As Integer = bytes(i) Xor &HA5
                bytes(i) = CByte(((b << 4) And &HF0) Or (b >> 4))
            Next
        End If
        Return Encoding.Unicode.GetString(bytes)
    End Function

    ''' <summary>
    ''' Options VERSION, ENCRYPTION (not supported), INSTOPT and MARS, then their data.
    ''' </summary>
    Private Function RespostaPreLogin() As Byte()
        Return {&H0, &H0, &H15, &H0, &H6, &H1, &H0, &H1B, &H0, &H1, &H2, &H0, &H1C, &H0, &H1, &H4, &H0, &H1D, &H0, &H1, &HFF,
                &HF, &H0, &H7, &HD0, &H0, &H0, &H2, &H0, &H0}
    End Function

    Private Function LoginAceite(ByVal login As Byte(), ByVal sBD As String) As Byte()
        Dim m As New MemoryStream
        ' ENVCHANGE: the database.
        Dim env As New MemoryStream
        env.WriteByte(1)
        env.WriteByte(CByte(sBD.Length))
        env.Write(Encoding.Unicode.GetBytes(sBD), 0, sBD.Length * 2)
        env.WriteByte(0)
        Token(m, &HE3, env.ToArray())
        ' LOGINACK: the client's own TDS version, big-endian, and the server's name and version.
        Dim ack As New MemoryStream
        ack.WriteByte(1)
        ack.Write(login.Skip(4).Take(4).Reverse().ToArray(), 0, 4)
        Dim sNome As String = "Microsoft SQL Server"
        ack.WriteByte(CByte(sNome.Length))
        ack.Write(Encoding.Unicode.GetBytes(sNome), 0, sNome.Length * 2)
        ack.Write({&HF, &H0, &H7, &HD0}, 0, 4)
        Token(m, &HAD, ack.ToArray())
        Fim(m, 0)
        Return m.ToArray()
    End Function

    Private Function LoginRecusado(ByVal sUtilizador As String) As Byte()
        Dim m As New MemoryStream
        Dim sMsg As String = "Login failed for user '" & sUtilizador & "'."
        Dim erro As New MemoryStream
        erro.Write(BitConverter.GetBytes(18456), 0, 4)
        erro.WriteByte(1)
        erro.WriteByte(14)
        erro.Write(BitConverter.GetBytes(CUShort(sMsg.Length)), 0, 2)
        erro.Write(Encoding.Unicode.GetBytes(sMsg), 0, sMsg.Length * 2)
        erro.WriteByte(0)
        erro.WriteByte(0)
        erro.Write(BitConverter.GetBytes(1), 0, 4)
        Token(m, &HAA, erro.ToArray())
        Fim(m, 2)
        Return m.ToArray()
    End Function

    Private Sub Token(ByVal m As Stream, ByVal tipo As Byte, ByVal dados As Byte())
        m.WriteByte(tipo)
        m.Write(BitConverter.GetBytes(CUShort(dados.Length)), 0, 2)
        m.Write(dados, 0, dados.Length)
    End Sub

    ''' <summary>
    ''' DONE: status (2 = error), current command and a 64-bit row count.
    ''' </summary>
    Private Sub Fim(ByVal m As Stream, ByVal iEstado As Short)
        m.WriteByte(&HFD)
        m.Write(BitConverter.GetBytes(iEstado), 0, 2)
        m.Write(New Byte(9) {}, 0, 10)
    End Sub

End Module
