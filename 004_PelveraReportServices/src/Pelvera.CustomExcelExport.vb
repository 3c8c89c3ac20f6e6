' Builds the spreadsheet stylesheet for the partial CustomExcelExport class as a single nested
' Open XML SDK expression. It declares lists of fonts, fills and borders, then cell formats that
' combine entries from those lists by their zero-based position. A cell in the workbook picks its
' look through a style index, which is the position of a cell format in the last list. Because
' every link is positional, the order of each list is part of how the styles work. The Excel alias
' makes Font and Color resolve to the spreadsheet types.
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Spreadsheet
Imports Excel = DocumentFormat.OpenXml.Spreadsheet

Partial Public Class CustomExcelExport
    ''' <summary>
    ''' Returns a new Stylesheet object on each call, and nothing in it reads outside state. A
    ''' cell's style index is the zero-based position of one of the eighteen cell formats declared
    ''' here, so index 0 gives plain 11-point black Calibri with no fill and no border. New fonts,
    ''' fills or formats should be appended at the end of their list. Inserting or reordering
    ''' entries shifts every later position and silently changes how existing cells look.
    ''' </summary>
    Private Function CreateStylesheet() As Stylesheet
        ' Fills 0 and 1 (None and Gray125) come first because spreadsheet applications reserve
        ' those two fill slots, so custom fills start at index 2. Border 0 is empty and border 1
        ' draws thin, auto-coloured lines on all four sides. Each format sets an Apply flag for
        ' every part that differs from the defaults. For example, format 10 uses FontId 5 (bold
        ' Calibri, colour 0000FF) and FillId 3 (solid D3D3D3), and sets both ApplyFont and
        ' ApplyFill. Format 5 adds only centred horizontal and vertical alignment, and format 6
        ' adds only border 1. Formats 13 to 17 all use the bold black font 7, paired with no fill
        ' or with fills 3, 5, 6 and 7.
        Return New Stylesheet(
            New Fonts(
                New Excel.Font(
                    New Excel.FontSize() With {.Val = 11},
                    New Excel.Color() With {.Rgb = New HexBinaryValue() With {.Value = "000000"}},
                    New Excel.FontName() With {.Val = "Calibri"}
                ),
                New Excel.Font(
                    New Excel.Bold(),
                    New Excel.FontSize() With {.Val = 11},
                    New Excel.Color() With {.Rgb = New HexBinaryValue() With {.Value = "FF0000"}},
                    New Excel.FontName() With {.Val = "Calibri"}
                ),
                New Excel.Font(
                    New Excel.Italic(),
                    New Excel.FontSize() With {.Val = 11},
                    New Excel.Color() With {.Rgb = New HexBinaryValue() With {.Value = "000000"}},
                    New Excel.FontName() With {.Val = "Calibri"}
                ),
                New Excel.Font(
                    New Excel.FontSize() With {.Val = 16},
                    New Excel.Color() With {.Rgb = New HexBinaryValue() With {.Value = "000000"}},
                    New Excel.FontName() With {.Val = "Times New Roman"}
                ),
                New Excel.Font(
                    New Excel.Bold(),
                    New Excel.FontSize() With {.Val = 11},
                    New Excel.Color() With {.Rgb = New HexBinaryValue() With {.Value = "008000"}},
                    New Excel.FontName() With {.Val = "Calibri"}
                ),
                New Excel.Font(
                    New Excel.Bold(),
                    New Excel.FontSize() With {.Val = 11},
                    New Excel.Color() With {.Rgb = New HexBinaryValue() With {.Value = "0000FF"}},
                    New Excel.FontName() With {.Val = "Calibri"}
                ),
                New Excel.Font(
                    New Excel.FontSize() With {.Val = 11},
                    New Excel.Color() With {.Rgb = New HexBinaryValue() With {.Value = "D3D3D3"}},
                    New Excel.FontName() With {.Val = "Calibri"}
                ),
                New Excel.Font(
                    New Excel.Bold(),
                    New Excel.FontSize() With {.Val = 11},
                    New Excel.Color() With {.Rgb = New HexBinaryValue() With {.Value = "000000"}},
                    New Excel.FontName() With {.Val = "Calibri"}
                )
            ),
            New Fills(
                New Fill(
                    New PatternFill() With {.PatternType = PatternValues.None}
                ),
                New Fill(
                    New PatternFill() With {.PatternType = PatternValues.Gray125}
                ),
                New Fill(
                    New PatternFill(
                        New ForegroundColor() With {.Rgb = New HexBinaryValue() With {.Value = "FFFFFF00"}}
                    ) With {.PatternType = PatternValues.Solid}
                ),
                New Fill(
                    New PatternFill(
                        New ForegroundColor() With {.Indexed = 64UI, .Rgb = New HexBinaryValue() With {.Value = "D3D3D3"}}
                    ) With {.PatternType = PatternValues.Solid}
                ),
                New Fill(
                    New PatternFill(
                        New ForegroundColor() With {.Indexed = 64UI, .Rgb = New HexBinaryValue() With {.Value = "FFFFFF"}}
                    ) With {.PatternType = PatternValues.Solid}
                ),
                New Fill(
                    New PatternFill(
                        New ForegroundColor() With {.Indexed = 64UI, .Rgb = New HexBinaryValue() With {.Value = "C8D9ED"}}
                    ) With {.PatternType = PatternValues.Solid}
                ),
                New Fill(
                    New PatternFill(
                        New ForegroundColor() With {.Indexed = 64UI, .Rgb = New HexBinaryValue() With {.Value = "E1F1FE"}}
                    ) With {.PatternType = PatternValues.Solid}
                ),
                New Fill(
                    New PatternFill(
                        New ForegroundColor() With {.Indexed = 64UI, .Rgb = New HexBinaryValue() With {.Value = "E6E6FA"}}
                    ) With {.PatternType = PatternValues.Solid}
                )
            ),
            New Borders(
                New Border(
                    New LeftBorder(),
                    New RightBorder(),
                    New TopBorder(),
                    New BottomBorder(),
                    New DiagonalBorder()
                ),
                New Border(
                    New LeftBorder(
                        New Excel.Color() With {.Auto = True}
                    ) With {.Style = BorderStyleValues.Thin},
                    New RightBorder(
                        New Excel.Color() With {.Auto = True}
                    ) With {.Style = BorderStyleValues.Thin},
                    New TopBorder(
                        New Excel.Color() With {.Auto = True}
                    ) With {.Style = BorderStyleValues.Thin},
                    New BottomBorder(
                        New Excel.Color() With {.Auto = True}
                    ) With {.Style = BorderStyleValues.Thin},
                    New DiagonalBorder()
                )
            ),
            New CellFormats(
                New CellFormat() With {.FontId = 0UI, .FillId = 0UI, .BorderId = 0UI},
                New CellFormat() With {.FontId = 1UI, .FillId = 0UI, .BorderId = 0UI, .ApplyFont = True},
                New CellFormat() With {.FontId = 2UI, .FillId = 0UI, .BorderId = 0UI, .ApplyFont = True},
                New CellFormat() With {.FontId = 3UI, .FillId = 0UI, .BorderId = 0UI, .ApplyFont = True},
                New CellFormat() With {.FontId = 0UI, .FillId = 2UI, .BorderId = 0UI, .ApplyFill = True},
                New CellFormat(
                    New Alignment() With {.Horizontal = HorizontalAlignmentValues.Center, .Vertical = VerticalAlignmentValues.Center}
                ) With {.FontId = 0UI, .FillId = 0UI, .BorderId = 0UI, .ApplyAlignment = True},
                New CellFormat() With {.FontId = 0UI, .FillId = 0UI, .BorderId = 1UI, .ApplyBorder = True},
                New CellFormat() With {.FontId = 4UI, .FillId = 0UI, .BorderId = 0UI, .ApplyFont = True},
                New CellFormat() With {.FontId = 5UI, .FillId = 0UI, .BorderId = 0UI, .ApplyFont = True},
                New CellFormat() With {.FontId = 0UI, .FillId = 3UI, .BorderId = 0UI, .ApplyFill = True},
                New CellFormat() With {.FontId = 5UI, .FillId = 3UI, .BorderId = 0UI, .ApplyFont = True, .ApplyFill = True},
                New CellFormat() With {.FontId = 0UI, .FillId = 4UI, .BorderId = 0UI, .ApplyFill = True},
                New CellFormat() With {.FontId = 5UI, .FillId = 4UI, .BorderId = 0UI, .ApplyFont = True, .ApplyFill = True},
                New CellFormat() With {.FontId = 7UI, .FillId = 3UI, .BorderId = 0UI, .ApplyFont = True, .ApplyFill = True},
                New CellFormat() With {.FontId = 7UI, .FillId = 0UI, .BorderId = 0UI, .ApplyFont = True},
                New CellFormat() With {.FontId = 7UI, .FillId = 5UI, .BorderId = 0UI, .ApplyFont = True, .ApplyFill = True},
                New CellFormat() With {.FontId = 7UI, .FillId = 6UI, .BorderId = 0UI, .ApplyFont = True, .ApplyFill = True},
                New CellFormat() With {.FontId = 7UI, .FillId = 7UI, .BorderId = 0UI, .ApplyFont = True, .ApplyFill = True}
            )
        )
    End Function
End Class
