' Builds a minimal SpreadsheetML stylesheet and attaches it to a workbook styles part. It holds
' one default font, the two fills that spreadsheet files reserve, one empty border, one base style
' format, one cell format and the built-in Normal style. Each format refers to its font, fill and
' border by zero-based position in these collections, so they only line up because each collection
' gets its entries in a fixed order. The collections are then appended to the stylesheet in the
' sequence the schema requires.
Imports System.Data.Common
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet

Partial Public Class CustomExcelExport

    ''' <summary>
    ''' Every Id set below is an index into a collection built here. A new font, fill or border must
    ''' be appended to its collection and that collection's Count raised before a format can refer
    ''' to it.
    ''' </summary>
    Private Sub GenerateWorkbookStylesPartContent(ByVal stylesPart As WorkbookStylesPart)

        ' Marking x14ac as ignorable lets readers that lack that extension namespace skip it. The
        ' prefix still has to be declared, which the next two lines do.
        Dim styleSheetElement As Stylesheet = New Stylesheet() With { _
            .MCAttributes = New MarkupCompatibilityAttributes() With { _
             .Ignorable = "x14ac" _
            } _
        }
        styleSheetElement.AddNamespaceDeclaration("mc", "http://schemas.openxmlformats.org/markup-compatibility/2006")
        styleSheetElement.AddNamespaceDeclaration("x14ac", "http://schemas.microsoft.com/office/spreadsheetml/2009/9/ac")

        ' Count is written by hand and is not derived from the children, so it must be kept equal
        ' to the number of fonts appended.
        Dim fontsElement As Fonts = New Fonts() With { _
            .Count = CType(1UI, System.UInt32), _
            .KnownFonts = CType(True, System.Boolean) _
        }

        Dim defaultFont As Font = New Font()

        Dim defaultFontSize As FontSize = New FontSize() With { _
            .Val = 11.0R _
        }

        Dim defaultFontColor As Color = New Color() With { _
            .Theme = 1UI _
        }

        Dim defaultFontName As FontName = New FontName() With { _
            .Val = "Calibri" _
        }

        Dim defaultFontFamily As FontFamilyNumbering = New FontFamilyNumbering() With { _
            .Val = 2 _
        }

        Dim defaultFontScheme As FontScheme = New FontScheme() With { _
            .Val = FontSchemeValues.Minor _
        }

        defaultFont.Append(defaultFontSize)
        defaultFont.Append(defaultFontColor)
        defaultFont.Append(defaultFontName)
        defaultFont.Append(defaultFontFamily)
        defaultFont.Append(defaultFontScheme)

        fontsElement.Append(defaultFont)

        ' The first two fills, none at index 0 and gray125 at index 1, are reserved by the
        ' spreadsheet format. Any custom fill would therefore start at index 2.
        Dim fillsElement As Fills = New Fills() With { _
            .Count = CType(2UI, System.UInt32) _
        }

        Dim noneFill As Fill = New Fill()

        Dim nonePattern As PatternFill = New PatternFill() With { _
            .PatternType = PatternValues.None _
        }

        noneFill.Append(nonePattern)

        Dim grayFill As Fill = New Fill()

        Dim grayPattern As PatternFill = New PatternFill() With { _
            .PatternType = PatternValues.Gray125 _
        }

        grayFill.Append(grayPattern)

        fillsElement.Append(noneFill)
        fillsElement.Append(grayFill)

        Dim bordersElement As Borders = New Borders() With { _
            .Count = CType(1UI, System.UInt32) _
        }

        Dim defaultBorder As Border = New Border()

        Dim leftBorderElement As LeftBorder = New LeftBorder()
        Dim rightBorderElement As RightBorder = New RightBorder()
        Dim topBorderElement As TopBorder = New TopBorder()
        Dim bottomBorderElement As BottomBorder = New BottomBorder()
        Dim diagonalBorderElement As DiagonalBorder = New DiagonalBorder()

        defaultBorder.Append(leftBorderElement)
        defaultBorder.Append(rightBorderElement)
        defaultBorder.Append(topBorderElement)
        defaultBorder.Append(bottomBorderElement)
        defaultBorder.Append(diagonalBorderElement)

        bordersElement.Append(defaultBorder)

        Dim cellStyleFormatsElement As CellStyleFormats = New CellStyleFormats() With { _
            .Count = CType(1UI, System.UInt32) _
        }

        ' Entry 0 of the cell style formats is the base that the Normal style and cell format 0
        ' point to.
        Dim defaultStyleFormat As CellFormat = New CellFormat() With { _
            .NumberFormatId = 0UI, _
            .FontId = 0UI, _
            .FillId = 0UI, _
            .BorderId = 0UI _
        }

        cellStyleFormatsElement.Append(defaultStyleFormat)

        Dim cellFormatsElement As CellFormats = New CellFormats() With { _
            .Count = CType(1UI, System.UInt32) _
        }

        ' Cell format 0 applies to cells that carry no style index. FormatId 0 ties it to style
        ' format entry 0 above.
        Dim defaultCellFormat As CellFormat = New CellFormat() With { _
            .NumberFormatId = 0UI, _
            .FontId = 0UI, _
            .FillId = 0UI, _
            .BorderId = 0UI, _
            .FormatId = 0UI _
        }

        cellFormatsElement.Append(defaultCellFormat)

        Dim cellStylesElement As CellStyles = New CellStyles() With { _
            .Count = CType(1UI, System.UInt32) _
        }

        ' BuiltinId 0 marks this as the built-in Normal style, and FormatId 0 points it at style
        ' format entry 0.
        Dim normalCellStyle As CellStyle = New CellStyle() With { _
            .Name = "Normal", _
            .FormatId = 0UI, _
            .BuiltinId = 0UI _
        }

        cellStylesElement.Append(normalCellStyle)
        ' The differential formats collection is written empty, with its Count matching at 0.
        Dim differentialFormatsElement As DifferentialFormats = New DifferentialFormats() With { _
            .Count = CType(0UI, System.UInt32) _
        }

        ' The schema fixes this child order: fonts, fills, borders, cellStyleXfs, cellXfs,
        ' cellStyles, dxfs. Reordering these appends yields a stylesheet that fails validation.
        styleSheetElement.Append(fontsElement)
        styleSheetElement.Append(fillsElement)
        styleSheetElement.Append(bordersElement)
        styleSheetElement.Append(cellStyleFormatsElement)
        styleSheetElement.Append(cellFormatsElement)
        styleSheetElement.Append(cellStylesElement)
        styleSheetElement.Append(differentialFormatsElement)

        ' Setting Stylesheet makes this tree the root of the part, replacing whatever stylesheet
        ' the part held before.
        stylesPart.Stylesheet = styleSheetElement
    End Sub
End Class
