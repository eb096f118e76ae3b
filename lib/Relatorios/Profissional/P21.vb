' Layout Relatorios.Profissional.P21: the report view and the data types its callers fill.

Namespace Relatorios.Profissional

    ''' <summary>
    ''' The constructor passes a Construtor header and a TipoRelatorio value through Recebe.
    ''' AddSource passes a single Formula that holds the row list.
    ''' </summary>
    Public Class P21
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "P21"
            DocumentName = "P21"
        End Sub

        ''' <summary>
        ''' tipo_Rel is passed as its own value under the key "tipo_Rel", not inside Construtor.
        ''' </summary>
        Public Sub New(param As Global.Relatorios.Profissional.P21.Construtor, tipo_Rel As Global.Relatorios.Profissional.P21.TipoRelatorio)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "param", param)
            Global.Relatorios.Conteudo.Recebe(Me, "tipo_Rel", tipo_Rel)
        End Sub

        ''' <summary>
        ''' AddSource receives one Formula object rather than a collection; the rows themselves are
        ''' in its ListaDados.
        ''' </summary>
        Public Sub AddSource(tableDataSource1 As Global.Relatorios.Profissional.P21.Formula)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "tableDataSource1", tableDataSource1)
        End Sub

        Public Class Construtor

            Public Property AnoInicioFim As Object
            Public Property CodigoPostal As String
            ''' <summary>
            ''' ComFaltasJustificadas starts False unless the caller sets it.
            ''' </summary>
            Public Property ComFaltasJustificadas As Boolean
            Public Property Concelho As String
            Public Property DataDiretorTurma As String
            Public Property DataXaY As String
            Public Property DiaSemana As String
            Public Property DiretorTurma As String
            Public Property EncEducacao As String
            Public Property HoraAtendimento As String
            Public Property Localidade As String
            Public Property Mencao As String
            Public Property Morada As String
            Public Property NomeAluno As Object
            Public Property NomeCurso As Object
            Public Property NomeMod As String
            Public Property NumProcesso As Object
            Public Property TituloDT As String
            Public Property Turma As String
        End Class

        ''' <summary>
        ''' ListaDados starts as Nothing, so the caller must assign a List before adding any Dados
        ''' rows.
        ''' </summary>
        Public Class Formula

            Public Property ListaDados As System.Collections.Generic.List(Of Global.Relatorios.Profissional.P21.Formula.Dados)

            ''' <summary>
            ''' One row of absence figures per Disciplina. Every field is Object, so a number, text
            ''' or Nothing is accepted alike.
            ''' </summary>
            Public Class Dados

                Public Property DiasFaltas As Object
                Public Property Disciplina As Object
                Public Property FaltasInjustificadas As Object
                Public Property FaltasJustificadas As Object
                Public Property FaltasRecuperadas As Object
                Public Property MaxFaltas As Object
                Public Property TotalFaltas As Object
            End Class
        End Class

        ''' <summary>
        ''' Com_Faltas is 0, which is also the value of an unassigned TipoRelatorio.
        ''' Com_Faltas_Recuperadas is 1 and Separa_Por_Modulos is 2.
        ''' </summary>
        Public Enum TipoRelatorio
            Com_Faltas
            Com_Faltas_Recuperadas
            Separa_Por_Modulos
        End Enum
    End Class

End Namespace
