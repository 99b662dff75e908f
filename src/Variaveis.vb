''' <summary>
''' Application-wide session, name and number constants, and alert colours used across the project.
''' </summary>
Friend Module Variaveis

    Public mySession As cl_sessao
    Public Const sNomeAplicacao As String = "Bancos CALVITOR"

    Public Const iNumeroAplicacao As Int32 = 49

    Public myboxAlertBackColor As Color = Color.FromArgb(0, 115, 198)
    Public myboxAlertForeColor As Color = Color.White


End Module
