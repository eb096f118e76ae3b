Imports Gizmox.WebGUI.Common.Resources

Namespace Faturacao.Web

    ''' <summary>The icons that the invoicing grids show in their action cells, as the program's loading sets them.</summary>
    Public NotInheritable Class StylerInit

        Private Sub New()
        End Sub

        Public Shared Property ImgEditCellDG As ResourceHandle
        Public Shared Property ImgDeleteCellDG As ResourceHandle
        Public Shared Property ImgCopyCellDG As ResourceHandle
        Public Shared Property ImgPrintCellDG As ResourceHandle
        Public Shared Property ImgErrorCellDG As ResourceHandle
        Public Shared Property ImgOkVerdeCellDG As ResourceHandle
        Public Shared Property ImgLupaProcurar As ResourceHandle

    End Class

End Namespace
