' Layout family Relatorios.Alunos.EB168_Perfis: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB168_Perfis

    Public Class Construtor

        Public Property IDRelatorio As String
    End Class

    ''' <summary>
    ''' Apagar, Criar, Editar and Leitura are Object, not Boolean, so each may hold a value of any
    ''' type. Menu is the only string.
    ''' </summary>
    Public Class Formula

        Public Property Apagar As Object
        Public Property Criar As Object
        Public Property Editar As Object
        Public Property Leitura As Object
        Public Property Menu As String
        Public Property Perfil As Object
        Public Property SubMenu As Object
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB168_Perfis"
            DocumentName = "EB168_Perfis"
        End Sub

        ''' <summary>
        ''' The constructor and AddSource both use the key "valor1". The constructor passes the
        ''' Construtor through Conteudo.Recebe, while AddSource passes a Formula through
        ''' Conteudo.AcrescentaDados.
        ''' </summary>
        Public Sub New(valor1 As Global.Relatorios.Alunos.EB168_Perfis.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "valor1", valor1)
        End Sub

        Public Sub AddSource(valor1 As Global.Relatorios.Alunos.EB168_Perfis.Formula)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "valor1", valor1)
        End Sub

        Public Sub SetToReport()
        End Sub
    End Class

End Namespace
