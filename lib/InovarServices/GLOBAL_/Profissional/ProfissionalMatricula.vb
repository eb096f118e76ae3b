Namespace InovarServices.GLOBAL_.Profissional

    ''' <summary>The enrolments of the professional courses.</summary>
    Partial Public Class ProfissionalMatriculaService

        ''' <summary>The guardian (profissional.matricula.fk_encarregadoeducacao) of each enrolment given that has one, by enrolment.</summary>
        Public Function DaPksEncarregadosEducacaoPorMatricula(pksMatricula As IEnumerable(Of Integer)) As Dictionary(Of Integer, Integer)
            Return InovarProfissionalDAL.DAL.DbProfissional.PQ("SELECT pk_matricula, fk_encarregadoeducacao FROM matricula WHERE pk_matricula = ANY(@m) AND fk_encarregadoeducacao IS NOT NULL",
                                                     "m", InovarProfissionalDAL.DAL.DbProfissional.PArr(If(pksMatricula, New Integer() {}))) _
                .Rows.Cast(Of DataRow)().ToDictionary(Function(r) CInt(r("pk_matricula")), Function(r) CInt(r("fk_encarregadoeducacao")))
        End Function

    End Class

End Namespace
