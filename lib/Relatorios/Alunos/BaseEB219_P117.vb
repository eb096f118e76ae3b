' Layout Relatorios.Alunos.BaseEB219_P117: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Report view that takes all its content in one constructor call, with no AddSource or
    ''' SetToReport step. The lists of absences and measures reach it inside the Formula object.
    ''' </summary>
    Public Class BaseEB219_P117
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "BaseEB219_P117"
            DocumentName = "BaseEB219_P117"
        End Sub

        ''' <summary>
        ''' Eight values go to Conteudo.Recebe in parameter order, each under its parameter's name.
        ''' The layout choice arrives as a TipoRelatorio under "valor3" and the logo as an untyped
        ''' Object.
        ''' </summary>
        Public Sub New(construtor As Global.Relatorios.Alunos.BaseEB219_P117.Construtor, formula As Global.Relatorios.Alunos.BaseEB219_P117.Formula, valor3 As Global.Relatorios.Alunos.BaseEB219_P117.TipoRelatorio, _MostraFaltasFJRecuperar As Boolean, _AssinaturaOrgaoGest As Boolean, _MostraFaltasFIRecuperar As Boolean, turmaFinancia As Boolean, logotipo_FundoSocialEuropeu As Object)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "construtor", construtor)
            Global.Relatorios.Conteudo.Recebe(Me, "formula", formula)
            Global.Relatorios.Conteudo.Recebe(Me, "valor3", valor3)
            Global.Relatorios.Conteudo.Recebe(Me, "_MostraFaltasFJRecuperar", _MostraFaltasFJRecuperar)
            Global.Relatorios.Conteudo.Recebe(Me, "_AssinaturaOrgaoGest", _AssinaturaOrgaoGest)
            Global.Relatorios.Conteudo.Recebe(Me, "_MostraFaltasFIRecuperar", _MostraFaltasFIRecuperar)
            Global.Relatorios.Conteudo.Recebe(Me, "turmaFinancia", turmaFinancia)
            Global.Relatorios.Conteudo.Recebe(Me, "logotipo_FundoSocialEuropeu", logotipo_FundoSocialEuropeu)
        End Sub

        ''' <summary>
        ''' Six header values; MostraLicenciamento is False unless set.
        ''' </summary>
        Public Class Construtor

            Public Property Aluno As String
            Public Property CargoGestao As String
            Public Property MostraLicenciamento As Boolean
            Public Property NomeEscola As String
            Public Property NomeMod As String
            Public Property NomeTurma As String
        End Class

        ''' <summary>
        ''' Repeats the six members of Construtor and adds three lists. Each list property is
        ''' Nothing until the caller assigns one, so an unset list and an empty list are different
        ''' inputs.
        ''' </summary>
        Public Class Formula

            Public Property Aluno As String
            Public Property CargoGestao As String
            Public Property FaltasInjustificadasPorRepor As System.Collections.Generic.List(Of Global.Relatorios.Alunos.BaseEB219_P117.Formula.FaltaInjustificadaPorRepor)
            Public Property FaltasJustificadasPorRepor As System.Collections.Generic.List(Of Global.Relatorios.Alunos.BaseEB219_P117.Formula.FaltaJustificadaPorRepor)
            Public Property MedidasCorretivas As System.Collections.Generic.List(Of Global.Relatorios.Alunos.BaseEB219_P117.Formula.MedidaCorretiva)
            Public Property MostraLicenciamento As Boolean
            Public Property NomeEscola As String
            Public Property NomeMod As String
            Public Property NomeTurma As String

            ''' <summary>
            ''' Declared empty here; its Disciplina, Data and Tempos come from the partial
            ''' declaration in BaseEB219_P117_FaltasMedidas.vb.
            ''' </summary>
            Public Class FaltaInjustificadaPorRepor
            End Class

            Public Class FaltaJustificadaPorRepor
            End Class

            ''' <summary>
            ''' Empty here; the partial declaration adds Disciplina, Data, Medida and Descricao.
            ''' </summary>
            Public Class MedidaCorretiva
            End Class
        End Class

        ''' <summary>
        ''' Six layout variants, each pairing a title and signature form with or without the
        ''' description column. With no explicit values they number 0 to 5 in declaration order, so
        ''' Modelo5_TituloAssinaturasEEDC_ComColunaDescricaoMedida is 2.
        ''' </summary>
        Public Enum TipoRelatorio
            Modelo5_TituloAssinaturasDocente_ComColunaDescricaoMedida
            Modelo5_TituloAssinaturasDocente_SemColunaDescricaoMedida
            Modelo5_TituloAssinaturasEEDC_ComColunaDescricaoMedida
            Modelo5_TituloAssinaturasEEDC_SemColunaDescricaoMedida
            Modelo5_TituloSemAssinaturas_ComDescricaoMedida
            Modelo5_TituloSemAssinaturas_SemDescricaoMedida
        End Enum
    End Class

End Namespace
