' Layout family Relatorios.Alunos.AN02: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.AN02

    ''' <summary>
    ''' This Formula carries only the rows; header values such as the discipline and class come
    ''' through the seven-argument constructor instead.
    ''' </summary>
    Public Class Formula

        Public Property Notas As System.Collections.Generic.List(Of Global.Relatorios.Alunos.AN02.Formula.Dados)

        ''' <summary>
        ''' Row columns here have no trimester prefix, unlike AN01's Dados; which trimester they
        ''' belong to is given once for the whole report through the tri constructor argument.
        ''' </summary>
        Public Class Dados

            Public Property CAP As Object
            Public Property CF As Object
            Public Property CPE As Object
            Public Property CPP As Object
            Public Property CT As Object
            Public Property MAC As Object
            Public Property Nome As Object
            Public Property Numero As Object
        End Class
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "AN02"
            DocumentName = "AN02"
        End Sub

        ''' <summary>
        ''' Me.New() sets Name and DocumentName first; the seven arguments then go to Recebe in
        ''' parameter order, each under a literal key equal to its parameter name.
        ''' </summary>
        Public Sub New(valor1 As String, texto As String, tri As Global.Relatorios.Alunos.AN02.Relatorio.Trimestre, nome As String, designacao As Object, disciplina As String, classe As String)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "valor1", valor1)
            Global.Relatorios.Conteudo.Recebe(Me, "texto", texto)
            Global.Relatorios.Conteudo.Recebe(Me, "tri", tri)
            Global.Relatorios.Conteudo.Recebe(Me, "nome", nome)
            Global.Relatorios.Conteudo.Recebe(Me, "designacao", designacao)
            Global.Relatorios.Conteudo.Recebe(Me, "disciplina", disciplina)
            Global.Relatorios.Conteudo.Recebe(Me, "classe", classe)
        End Sub

        Public Sub SetToReport(f As Global.Relatorios.Alunos.AN02.Formula)
            Global.Relatorios.Conteudo.Recebe(Me, "f", f)
        End Sub

        ''' <summary>
        ''' Members take the default underlying values 0, 1 and 2, so Trimestre.II reaches Recebe as
        ''' this enum type with value 1.
        ''' </summary>
        Public Enum Trimestre
            I
            II
            III
        End Enum
    End Class

End Namespace
