' Layout Relatorios.Alunos.EB019: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    Public Class EB019
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB019"
            DocumentName = "EB019"
        End Sub

        ''' <summary>
        ''' Two values reach Conteudo.Recebe in order, the Construtor and then the Boolean, each
        ''' under its parameter name, after Me.New() has set the names.
        ''' </summary>
        Public Sub New(construtor As Global.Relatorios.Alunos.EB019.Construtor, situacaoMatriculaSobreFotografia As Boolean)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "construtor", construtor)
            Global.Relatorios.Conteudo.Recebe(Me, "situacaoMatriculaSobreFotografia", situacaoMatriculaSobreFotografia)
        End Sub

        ''' <summary>
        ''' Takes a typed list of Formula rows and hands it whole to Conteudo.AcrescentaDados under
        ''' the key "dadosReport".
        ''' </summary>
        Public Sub AddSource(dadosReport As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB019.Formula))
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "dadosReport", dadosReport)
        End Sub

        ''' <summary>
        ''' DiretorTurma, Escola and Turma are Object; every other field is a String.
        ''' </summary>
        Public Class Construtor

            Public Property Ano As String
            Public Property AnoLetivo As String
            Public Property Cargo As String
            Public Property CargoAssinatura As String
            Public Property Delegado As String
            Public Property DiretorTurma As Object
            Public Property Escola As Object
            Public Property IDRelatorio As String
            Public Property SubDelegado As String
            Public Property Turma As Object
        End Class

        ''' <summary>
        ''' Each row carries six numbered slots, and slot n groups Foto_n, NomeAluno_n, NumAluno_n
        ''' and SituacaoAluno_n. For example, 14 students placed in order fill two full rows and
        ''' slots 1 and 2 of a third row. That third row's slots 3 to 6 keep NumAluno at 0 and their
        ''' other fields at Nothing.
        ''' </summary>
        Public Class Formula

            Public Property Foto_1 As System.Drawing.Image
            Public Property Foto_2 As System.Drawing.Image
            Public Property Foto_3 As System.Drawing.Image
            Public Property Foto_4 As System.Drawing.Image
            Public Property Foto_5 As System.Drawing.Image
            Public Property Foto_6 As System.Drawing.Image
            Public Property NomeAluno_1 As Object
            Public Property NomeAluno_2 As Object
            Public Property NomeAluno_3 As Object
            Public Property NomeAluno_4 As Object
            Public Property NomeAluno_5 As Object
            Public Property NomeAluno_6 As Object
            ''' <summary>
            ''' NumAluno values are Integers, so an empty slot reads 0 rather than Nothing.
            ''' </summary>
            Public Property NumAluno_1 As Integer
            Public Property NumAluno_2 As Integer
            Public Property NumAluno_3 As Integer
            Public Property NumAluno_4 As Integer
            Public Property NumAluno_5 As Integer
            Public Property NumAluno_6 As Integer
            Public Property SituacaoAluno_1 As Object
            Public Property SituacaoAluno_2 As Object
            Public Property SituacaoAluno_3 As Object
            Public Property SituacaoAluno_4 As Object
            Public Property SituacaoAluno_5 As Object
            Public Property SituacaoAluno_6 As Object
        End Class
    End Class

End Namespace
