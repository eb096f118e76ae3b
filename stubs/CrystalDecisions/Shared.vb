' Stand-in for the Crystal Reports shared types (export formats, page margins, paper settings).
Namespace CrystalDecisions.Shared

    Public Enum ExportFormatType
        NoFormat
        CrystalReport
        RichText
        WordForWindows
        Excel
        PortableDocFormat
        HTML32
        HTML40
        ExcelRecord
        Text
        CharacterSeparatedValues
        TabSeperatedText
        EditableRTF
        Xml
        RPTR
        ExcelWorkbook
    End Enum

    Public Structure PageMargins
        Public leftMargin As Integer
        Public topMargin As Integer
        Public rightMargin As Integer
        Public bottomMargin As Integer

        Public Sub New(leftMargin As Integer, topMargin As Integer, rightMargin As Integer, bottomMargin As Integer)
            Me.leftMargin = leftMargin
            Me.topMargin = topMargin
            Me.rightMargin = rightMargin
            Me.bottomMargin = bottomMargin
        End Sub
    End Structure

    ''' <summary>
    ''' Numbered 0 to 5 here; Crystal Reports uses Windows paper-size numbers (A4 is 9) and more
    ''' sizes.
    ''' </summary>
    Public Enum PaperSize
        DefaultPaperSize
        PaperA3
        PaperA4
        PaperA5
        PaperLetter
        PaperLegal
    End Enum

    Public Enum PaperOrientation
        DefaultPaperOrientation
        Portrait
        Landscape
    End Enum

End Namespace
