' Members of the layouts of EB121, EB124, EB128, EB129, EB131, EB170, EB212 and ModulosPraticos that their callers fill.

Namespace Relatorios.Alunos.EB121

    Partial Public Class Formula
        ''' <summary>
        ''' A new instance starts with every String member as Nothing and
        ''' IncluirObservacaoDificuldade as False, so a caller that sets only some members leaves
        ''' the rest in those states.
        ''' </summary>
        Public Property AnoLetivo As String
        Public Property Ano As String
        Public Property Turma As String
        Public Property NomeDisciplina As String
        ''' <summary>
        ''' Periodo is typed Object, so any value may be assigned, not only text; code reading it
        ''' must cope with whatever type the caller chose.
        ''' </summary>
        Public Property Periodo As Object
        Public Property TituloDocente As String
        Public Property Anexos As String
        Public Property IncluirObservacaoDificuldade As Boolean
    End Class

End Namespace

Namespace Relatorios.Alunos.EB124

    ''' <summary>One support lesson of the teacher's map (the columns of the query) and the teacher's name.</summary>
    Partial Public Class Formula
        Public Property Aluno As String
        ''' <summary>
        ''' NumeroProcesso, TemposDados and TemposFaltas are Integer and read 0 when never set,
        ''' which cannot be told apart from a real zero.
        ''' </summary>
        Public Property NumeroProcesso As Integer
        Public Property Turma As String
        Public Property Ano As String
        Public Property Disciplina As String
        Public Property Grupo As String
        ''' <summary>
        ''' Inicio and Termo are kept as String, so they hold whatever text the caller formats; no
        ''' date parsing or checking happens here.
        ''' </summary>
        Public Property Inicio As String
        Public Property Termo As String
        Public Property TemposDados As Integer
        Public Property TemposFaltas As Integer
        Public Property Docente As String
    End Class

End Namespace

Namespace Relatorios.Alunos.EB128

    Partial Public Class Formula
        ''' <summary>A company's tutor: Empresa, Monitor, Cargo, Telefone, Email.</summary>
        Public Class Dados
            Public Property Empresa As String
            Public Property Monitor As String
            Public Property Cargo As String
            Public Property Telefone As String
            Public Property Email As String
        End Class
    End Class

End Namespace

Namespace Relatorios.Alunos.EB129

    Partial Public Class Formula
        ''' <summary>A pupil on internship: Numero, Aluno, Empresa, Monitor, DataInicio, DataTermo.</summary>
        Public Class Dados
            ''' <summary>
            ''' Numero is Integer while DataInicio and DataTermo are String, so the dates compare as
            ''' text and not as dates: "10/01" orders before "9/01".
            ''' </summary>
            Public Property Numero As Integer
            Public Property Aluno As String
            Public Property Empresa As String
            Public Property Monitor As String
            Public Property DataInicio As String
            Public Property DataTermo As String
        End Class
    End Class

End Namespace

Namespace Relatorios.Alunos.EB131

    Partial Public Class Formula
        ''' <summary>A clause of the internship protocol: Numero, Clausula, Texto.</summary>
        Public Class Dados
            Public Property Numero As Integer
            Public Property Clausula As String
            Public Property Texto As String
        End Class
    End Class

End Namespace

Namespace Relatorios.Alunos.EB212

    Partial Public Class Formula
        Partial Public Class Dados
            Public Property Clausula As String
            Public Property Descricao As String
            Public Property Titulo As String
        End Class
    End Class

End Namespace

Namespace Relatorios.Alunos

    Partial Public Class EB170

        Partial Public Class Formula
            Public Property Disciplina As String
            ''' <summary>
            ''' NumModulos is text: compared as strings, "10" orders before "9", so counting or
            ''' sorting by it needs a conversion first.
            ''' </summary>
            Public Property NumModulos As String
        End Class

    End Class

End Namespace

Namespace Relatorios.Alunos.ModulosPraticos

    Partial Public Class Formula
        ''' <summary>
        ''' All four members are String, so Nota is stored as text and any arithmetic on it needs
        ''' parsing.
        ''' </summary>
        Public Property Disciplina As String
        Public Property Modulo As String
        Public Property Nota As String
        Public Property Data As String
    End Class

End Namespace
