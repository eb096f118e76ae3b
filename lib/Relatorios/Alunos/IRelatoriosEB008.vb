' Layout Relatorios.Alunos.IRelatoriosEB008: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    Public Interface IRelatoriosEB008
        Sub SetConstrutor(construtor As Global.Relatorios.Alunos.EB008.Construtor)
    End Interface

End Namespace
