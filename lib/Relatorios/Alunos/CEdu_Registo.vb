' Layout family Relatorios.Alunos.CEdu_Registo: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.CEdu_Registo

    ''' <summary>
    ''' One record of the first list given to SetToReport. Apart from the String AnoLetivo and
    ''' IDRelatorio and the Integer NumeroRegisto, which is 0 when unset, every member is Object.
    ''' </summary>
    Public Class Formula

        Public Property AlunoFoto As Object
        Public Property AlunoNome As Object
        Public Property AlunoProcesso As Object
        Public Property AnoLetivo As String
        Public Property Data As Object
        Public Property EncaminhadoPorDocente As Object
        Public Property EncaminhamentoDirecaoObs As Object
        Public Property EncaminhamentoDirecaoTipo As Object
        Public Property EncaminhamentoDisciplina As Object
        Public Property EncaminhamentoDocente As Object
        Public Property EncaminhamentoTipo As Object
        Public Property IDRelatorio As String
        Public Property Intervenientes As Object
        Public Property NumeroRegisto As Integer
        Public Property Periodo As Object
        Public Property TempoLetivo As Object
        Public Property Turma As Object
    End Class

    ''' <summary>
    ''' Pair of Object members, Nome and Tipo. Nothing in these types links it to
    ''' Formula.Intervenientes, which is typed Object.
    ''' </summary>
    Public Class Interveniente

        Public Property Nome As Object
        Public Property Tipo As Object
    End Class

    ''' <summary>
    ''' Report view with no data constructor: everything arrives through one SetToReport call.
    ''' </summary>
    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "CEdu_Registo"
            DocumentName = "CEdu_Registo"
        End Sub

        ''' <summary>
        ''' Passes two lists through Recebe under keys equal to the parameter names; the second list
        ''' holds Formula items from the CEdu_Registo_SubPerguntas namespace.
        ''' </summary>
        Public Sub SetToReport(dados As System.Collections.Generic.List(Of Global.Relatorios.Alunos.CEdu_Registo.Formula), dados_campos As System.Collections.Generic.List(Of Global.Relatorios.Alunos.CEdu_Registo_SubPerguntas.Formula))
            Global.Relatorios.Conteudo.Recebe(Me, "dados", dados)
            Global.Relatorios.Conteudo.Recebe(Me, "dados_campos", dados_campos)
        End Sub
    End Class

End Namespace
