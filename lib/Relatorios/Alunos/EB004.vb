' Layout family Relatorios.Alunos.EB004: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB004

    ''' <summary>
    ''' Header for EB004. The EB004b report, in its own namespace, takes this same type in its
    ''' constructor, so a change here affects both layouts.
    ''' </summary>
    Public Class Construtor

        Public Property AnoLetivo As String
        Public Property Educadora As Object
        Public Property EducadoraTitulo As String
        Public Property Escola As Object
        Public Property IDRelatorio As String
        Public Property Turma As Object
    End Class

    ''' <summary>
    ''' Declares no members.
    ''' </summary>
    Public Class Formula
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB004"
            DocumentName = "EB004"
        End Sub

        ''' <summary>
        ''' Runs Me.New() first, then passes the report and valor1 to Conteudo.Recebe.
        ''' </summary>
        Public Sub New(valor1 As Global.Relatorios.Alunos.EB004.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "valor1", valor1)
        End Sub

        Public Sub AddSource(valor1 As Object)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "valor1", valor1)
        End Sub

        Public Sub SetToReport()
        End Sub
    End Class

End Namespace
