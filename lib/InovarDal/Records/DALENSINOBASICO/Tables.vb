' Names of the tables of the namespace's record classes.

Namespace InovarDal.DALENSINOBASICO

    ''' <summary>
    ''' Table names as constants, each equal to its own name, so Tables.Turma can replace the
    ''' literal "Turma" that the Turma record passes in Schema.
    ''' </summary>
    Public NotInheritable Class Tables
        ''' <summary>
        ''' A renamed table must change both its constant here and the name in the matching record's
        ''' Schema, because nothing links the two.
        ''' </summary>
        Public Const ActividadesNaoLectivas As String = "ActividadesNaoLectivas"
        Public Const AvaliacaoMatricula As String = "AvaliacaoMatricula"
        Public Const AvaliacaoMatriculaTurma As String = "AvaliacaoMatriculaTurma"
        Public Const Configuracao As String = "Configuracao"
        Public Const CorrespondenciaTipoDisciplinasSecundario As String = "CorrespondenciaTipoDisciplinasSecundario"
        Public Const Curso As String = "Curso"
        Public Const Disciplina As String = "Disciplina"
        Public Const EquipaPedagogicaActasOutrosElementos As String = "EquipaPedagogicaActasOutrosElementos"
        Public Const EquipaPedagogicaActasTurma As String = "EquipaPedagogicaActasTurma"
        Public Const EquipaPedagogicaAtasFicheiro As String = "EquipaPedagogicaAtasFicheiro"
        Public Const EquipaPedagogicaSintese As String = "EquipaPedagogicaSintese"
        Public Const EquipaPedagogicaSintesesIntercalares As String = "EquipaPedagogicaSintesesIntercalares"
        Public Const FichaApoio As String = "FichaApoio"
        Public Const LinhaMatricula As String = "LinhaMatricula"
        Public Const LinhaMatriculaNota As String = "LinhaMatriculaNota"
        ''' <summary>
        ''' Matricula, MatrizCurricular, OfertaCurricular, OfertaTurno and
        ''' ReuniaoEncarregadoEducacao all match the names their record classes use in Schema.
        ''' </summary>
        Public Const Matricula As String = "Matricula"
        Public Const MatrizCurricular As String = "MatrizCurricular"
        Public Const OfertaCurricular As String = "OfertaCurricular"
        Public Const OfertaTurno As String = "OfertaTurno"
        Public Const ReuniaoEncarregadoEducacao As String = "ReuniaoEncarregadoEducacao"
        Public Const Turma As String = "Turma"
        Public Const Z_TipoIdentificacao As String = "Z_TipoIdentificacao"
    End Class

End Namespace
