' Layout family Relatorios.Alunos.SEC007: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.SEC007

    ''' <summary>
    ''' Builds the SEC007 report from three inputs: a Construtor of header values given to the
    ''' constructor, DataTables given to AddSource, and a Nota header given to SetCabecalhoDaTabela.
    ''' Header values go to Relatorios.Conteudo.Recebe and tables go to AcrescentaDados. The
    ''' SEC007_SemASE and SEC007_SemASESemRep layouts reuse Construtor and Nota, so changing either
    ''' type changes those layouts too.
    ''' </summary>
    Public Class Construtor

        ''' <summary>
        ''' Ano, CursoEcoFinanciado, DTNome, Escola and Turma are typed Object, so the compiler
        ''' accepts any value in them. AnoLetivo, Curso and IDRelatorio must be strings.
        ''' </summary>
        Public Property Ano As Object
        Public Property AnoLetivo As String
        Public Property Curso As String
        Public Property CursoEcoFinanciado As Object
        Public Property DTNome As Object
        Public Property Escola As Object
        Public Property IDRelatorio As String
        Public Property Turma As Object
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "SEC007"
            DocumentName = "SEC007"
        End Sub

        ''' <summary>
        ''' Me.New() has to stay first in the constructor, which the language requires, so that Name
        ''' and DocumentName are set before valor1 is passed on.
        ''' </summary>
        Public Sub New(valor1 As Global.Relatorios.Alunos.SEC007.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "valor1", valor1)
        End Sub

        ''' <summary>
        ''' Uses AcrescentaDados rather than the Recebe call the other members use, and keys the
        ''' table as "dt".
        ''' </summary>
        Public Sub AddSource(dt As System.Data.DataTable)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "dt", dt)
        End Sub

        ''' <summary>
        ''' The header object is passed whole under the key "cabecalhoDisciplinasTyped".
        ''' </summary>
        Public Sub SetCabecalhoDaTabela(cabecalhoDisciplinasTyped As Global.Relatorios.Alunos.SEC007.Formula.Nota)
            Global.Relatorios.Conteudo.Recebe(Me, "cabecalhoDisciplinasTyped", cabecalhoDisciplinasTyped)
        End Sub

        Public Sub SetToReport()
        End Sub
    End Class

End Namespace

Namespace Relatorios.Alunos.SEC007.Formula

    ''' <summary>
    ''' Table header for at most 16 subjects. NomeDiscNDoCabecalho holds the name shown for column
    ''' N, and AlunosMatriculadosDiscN holds the value paired with it, with N running from 1 to 16.
    ''' A 17th subject would need a new pair of properties. Formula is a namespace here, not a
    ''' class.
    ''' </summary>
    Public Class Nota

        Public Property AlunosMatriculadosDisc1 As Object
        Public Property AlunosMatriculadosDisc2 As Object
        Public Property AlunosMatriculadosDisc3 As Object
        Public Property AlunosMatriculadosDisc4 As Object
        Public Property AlunosMatriculadosDisc5 As Object
        Public Property AlunosMatriculadosDisc6 As Object
        Public Property AlunosMatriculadosDisc7 As Object
        Public Property AlunosMatriculadosDisc8 As Object
        Public Property AlunosMatriculadosDisc9 As Object
        Public Property AlunosMatriculadosDisc10 As Object
        Public Property AlunosMatriculadosDisc11 As Object
        Public Property AlunosMatriculadosDisc12 As Object
        Public Property AlunosMatriculadosDisc13 As Object
        Public Property AlunosMatriculadosDisc14 As Object
        Public Property AlunosMatriculadosDisc15 As Object
        Public Property AlunosMatriculadosDisc16 As Object
        Public Property NomeDisc1DoCabecalho As Object
        Public Property NomeDisc2DoCabecalho As Object
        Public Property NomeDisc3DoCabecalho As Object
        Public Property NomeDisc4DoCabecalho As Object
        Public Property NomeDisc5DoCabecalho As Object
        Public Property NomeDisc6DoCabecalho As Object
        Public Property NomeDisc7DoCabecalho As Object
        Public Property NomeDisc8DoCabecalho As Object
        Public Property NomeDisc9DoCabecalho As Object
        Public Property NomeDisc10DoCabecalho As Object
        Public Property NomeDisc11DoCabecalho As Object
        Public Property NomeDisc12DoCabecalho As Object
        Public Property NomeDisc13DoCabecalho As Object
        Public Property NomeDisc14DoCabecalho As Object
        Public Property NomeDisc15DoCabecalho As Object
        Public Property NomeDisc16DoCabecalho As Object
    End Class

End Namespace
