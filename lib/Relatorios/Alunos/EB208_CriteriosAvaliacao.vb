' Layout Relatorios.Alunos.EB208_CriteriosAvaliacao: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Defines the Telerik report "EB208_CriteriosAvaliacao", plus its nested Construtor header and
    ''' Dados types. The constructor passes the header under "construtor".
    ''' SetToSubTabelaCriteriosAvaliacao passes a list of Dados under "gto" and a string under
    ''' "valor2", both through Recebe. Each Dados describes one subject or module and owns its list
    ''' of Criterio entries.
    ''' </summary>
    Public Class EB208_CriteriosAvaliacao
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB208_CriteriosAvaliacao"
            DocumentName = "EB208_CriteriosAvaliacao"
        End Sub

        Public Sub New(construtor As Global.Relatorios.Alunos.EB208_CriteriosAvaliacao.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "construtor", construtor)
        End Sub

        ''' <summary>
        ''' Both values go through Recebe in this order, first "gto" and then "valor2".
        ''' </summary>
        Public Sub SetToSubTabelaCriteriosAvaliacao(gto As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB208_CriteriosAvaliacao.Dados), valor2 As String)
            Global.Relatorios.Conteudo.Recebe(Me, "gto", gto)
            Global.Relatorios.Conteudo.Recebe(Me, "valor2", valor2)
        End Sub

        Public Class Construtor

            Public Property AnoLetivo As String
            Public Property Curso As String
            Public Property IDRelatorio As String
            Public Property NomeTurma As String
        End Class

        Public Class Dados

            ''' <summary>
            ''' Each Dados owns its own list of criteria; the property stays Nothing until a caller
            ''' assigns one.
            ''' </summary>
            Public Property Criterios As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB208_CriteriosAvaliacao.Dados.Criterio)
            Public Property Disciplina As Object
            Public Property IsEnsinoBasico As Boolean
            Public Property Modulo As Object
            ''' <summary>
            ''' Typed with the enum Relatorios.Alunos.Enums.Organizacao, so only its members, or its
            ''' default, can be stored.
            ''' </summary>
            Public Property Organizacao As Global.Relatorios.Alunos.Enums.Organizacao

            Public Class Criterio

                Public Property Dominio As Object
                Public Property InstrumentoDeAvaliacao As Object
                Public Property IntervaloDeDatas As Object
                ''' <summary>
                ''' The four Peso fields are Object, so a weight may be a number, text or Nothing,
                ''' with no conversion here.
                ''' </summary>
                Public Property Peso1 As Object
                Public Property Peso2 As Object
                Public Property Peso3 As Object
                Public Property Peso4 As Object
            End Class
        End Class
    End Class

End Namespace
