' Decides whether a presentation shape, reached through late-bound COM calls, contains a search
' string, and returns 1 on a match and 0 otherwise. It first tries the shape's own text-range Find
' with the raw string, then with the string after modCommon's upper and wide conversions, and
' swallows errors so shapes without text fall through. It then branches on the shape type: it
' searches table cells, recurses into group members and diagram nodes, and scans the data of
' embedded MSGraph or Excel charts. Text read by hand gets the same conversions before Contains,
' so both sides are compared in one form.
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Runtime.InteropServices

Namespace ObneBex
Public Class clsSerachDefault
    Implements itfSearch

    ''' <summary>
    ''' Returns an Integer flag rather than a Boolean, and the recursive calls below test it for 1.
    ''' </summary>
    Public Function SearchText(ByVal oShape As Object, ByVal SearchString As String, Optional ByVal objZip As C1.C1Zip.C1ZipFile = Nothing, Optional ByVal prmPageCount As Integer = 0, Optional ByVal prmShapeType As String = "") As Integer Implements itfSearch.SearchText

        Dim I As Integer
        Dim j As Object
        Dim k As String
        Dim oFind As Object
        Dim Ret As Integer = 0

        'テキスト範囲をそのまま検索する
        Try
            ' Find gives Nothing when there is no match, and a shape without a text frame throws,
            ' which the empty Catch absorbs.
            Dim oTextRange As Object = oShape.TextFrame.TextRange
            oFind = oTextRange.Find(SearchString)
            If oFind Is Nothing Then
            Else
                Return 1
            End If
            oTextRange = Nothing
        Catch ex As Exception

        End Try

        '余計な文字列を除去する
        SearchString = modCommon.ConvertWide(modCommon.ConvertUpper(SearchString))

        '変換後の文字列でテキスト範囲を検索する
        Try
            ' The raw search can miss text stored in another case or width, so it is repeated with
            ' the converted string, which every later check also uses.
            Dim oTextRange As Object = oShape.TextFrame.TextRange
            oFind = oTextRange.Find(SearchString)
            If oFind Is Nothing Then
            Else
                Return 1
            End If
            oTextRange = Nothing
        Catch ex As Exception

        End Try

        ' Type is read once into a late-bound Object and compared with numeric shape-type codes.
        Dim shapeType As Object = oShape.Type

        'テーブル (msoTable)
        If shapeType = 19 Then
            ' Rows and cells are 1-based collections, so the loops run from 1 to Count.
            For intRowIndex As Integer = 1 To CInt(oShape.Table.Rows.Count)
                For intCellsIndex As Integer = 1 To CInt(oShape.Table.Rows(intRowIndex).Cells.Count)
                    k = oShape.Table.Rows(intRowIndex).Cells(intCellsIndex).Shape.TextFrame.TextRange.Text
                    '余計な文字列を除去する
                    k = modCommon.ConvertWide(modCommon.ConvertUpper(k))

                    If k.Contains(SearchString) Then
                        Return 1
                    End If
                Next
            Next

            'グループ (msoGroup)
        ElseIf shapeType = 6 Then
            For I = 1 To CInt(oShape.GroupItems.Count)
                ' The recursive call receives the already converted string: its first Find uses it
                ' unchanged and its second converts it again.
                Ret = SearchText(oShape.GroupItems(I), SearchString)

                If Ret = 1 Then
                    Return 1
                End If
            Next

            'ダイアグラム (msoDiagram)
        ElseIf shapeType = 21 Then
            For I = 1 To CInt(oShape.Diagram.Nodes.Count)
                Ret = SearchText(oShape.Diagram.Nodes(I).TextShape, SearchString)
                If Ret = 1 Then
                    Return 1
                End If
            Next

            'グラフ (msoChart)
        ElseIf shapeType = 3 Then
            ' Chart shapes are only written to the console here, so the function goes on to return
            ' 0.
            Console.WriteLine(oShape.Type)
            Console.WriteLine(oShape.Name)

            '埋め込みOLEオブジェクト (msoEmbeddedOLEObject)
        ElseIf shapeType = 7 Then

            ' Mid takes the first 13 characters as a prefix test, so a ProgID that continues after
            ' the class name still matches.
            If Mid(oShape.OLEFormat.ProgID, 1, 13) = "MSGraph.Chart" Then

                j = oShape.OLEFormat.Object.Application.DataSheet

                ' Row 1 is scanned rightwards from column 2 and column 1 downwards from row 2,
                ' each stopping at the first empty cell, so cell (1,1) is never checked; for
                ' example, headers in B1 and C1 with D1 empty give two comparisons.
                Dim intCol As Integer = 2
                k = j.Cells(1, intCol).value
                While k <> ""
                    k = modCommon.ConvertWide(modCommon.ConvertUpper(k))
                    If k.Contains(SearchString) Then
                        Return 1
                    End If
                    intCol = intCol + 1
                    k = j.Cells(1, intCol).value
                End While

                Dim intRow As Integer = 2
                k = j.Cells(intRow, 1).value
                While k <> ""
                    k = modCommon.ConvertWide(modCommon.ConvertUpper(k))
                    If k.Contains(SearchString) Then
                        Return 1
                    End If
                    intRow = intRow + 1
                    k = j.Cells(intRow, 1).value
                End While

            ElseIf Mid(oShape.OLEFormat.ProgID, 1, 11) = "Excel.Chart" Then
                ' Excel's Cells.Find searches only the first worksheet, using the converted
                ' string.
                j = oShape.OLEFormat.Object.Worksheets(1).Cells.Find(SearchString)
                If j Is Nothing Then
                Else
                    j = Nothing

                    Return 1
                End If

            End If

        Else
            ' Unlike the type branches above, this one sits inside a Try, so a shape lacking these
            ' properties yields 0 rather than an error.
            Try

                If oShape.HasTextFrame Then
                    If oShape.TextFrame.HasText Then
                        k = oShape.TextFrame.TextRange.Text
                        '余計な文字列を除去する
                        k = modCommon.ConvertWide(modCommon.ConvertUpper(k))

                        If k.Contains(SearchString) Then
                            Return 1
                        End If
                    End If
                ElseIf oShape.HasDiagram Then

                    ' A shape with no text frame but with a diagram is searched node by node, as
                    ' in the msoDiagram branch.
                    For I = 1 To CInt(oShape.Diagram.Nodes.Count)
                        Ret = SearchText(oShape.Diagram.Nodes(I).TextShape, SearchString)
                        If Ret = 1 Then
                            Return 1
                        End If
                    Next

                End If

            Catch ex As Exception

            End Try
        End If

        ' Reached when no branch found a match, including embedded objects whose ProgID matches
        ' neither chart prefix.
        Return 0

    End Function

End Class
End Namespace
