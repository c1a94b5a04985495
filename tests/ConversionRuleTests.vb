''' <summary>
''' Checks how a single TEXT comment becomes LINE records: each test converts one line through
''' LineRecords and compares the result with the four strokes of 入 drawn at 64,32, shifted by Moved
''' to where later glyphs should land.
''' </summary>
Public Class ConversionRuleTests

    ' 入 at TEXT 64 32, scale 1
    Private ReadOnly Iri As String() = {"LINE Normal 72 35 78 35", "LINE Normal 78 35 78 44", "LINE Normal 78 44 66 62", "LINE Normal 78 44 91 62"}

    ''' <summary>
    ''' Shifts both end points of each LINE Normal record, adding dx to fields 2 and 4 and dy to
    ''' fields 3 and 5; input must be in that six-field form.
    ''' </summary>
    Private Shared Function Moved(records As String(), dx As Integer, dy As Integer) As String()
        Return records.Select(Function(r)
                                  Dim f As String() = r.Split(" "c)
                                  Return String.Format("LINE Normal {0} {1} {2} {3}", CInt(f(2)) + dx, CInt(f(3)) + dy, CInt(f(4)) + dx, CInt(f(5)) + dy)
                              End Function).ToArray()
    End Function

    <Fact>
    Public Sub GlyphIsDrawnAtTheTextPositionAndAdvancesByItsWidth()
        Dim records As String() = LineRecords("TEXT 64 32 Left 2 ;入A入")
        Assert.Equal(Iri, records.Take(4))
        ' 31 units after the full-width 入, then 16 after the half-width A
        Assert.Equal(Moved(Iri, 47, 0), records.Skip(records.Length - 4))
    End Sub

    <Fact>
    Public Sub SizeAlignmentAndLineBreakPlaceTheNextGlyph()
        Dim doubled As String() = {"LINE Normal 80 38 92 38", "LINE Normal 92 38 92 56", "LINE Normal 92 56 68 92", "LINE Normal 92 56 118 92"}
        ' At size 3 every offset from 64,32 doubles (72,35 becomes 80,38), and the advance doubles
        ' from 31 to 62.
        Assert.Equal(doubled.Concat(Moved(doubled, 62, 0)), LineRecords("TEXT 64 32 Left 3 ;入入"))
        ' VLeft stacks the second glyph 33 units down instead of across.
        Assert.Equal(Iri.Concat(Moved(Iri, 0, 33)), LineRecords("TEXT 64 32 VLeft 2 ;入入"))
        ' In VB the literal \n is a backslash and an n, not a newline. The converter must treat it
        ' as a break that returns x to 64 and moves down 33.
        Assert.Equal(Iri.Concat(Moved(Iri, 31, 0)).Concat(Moved(Iri, 0, 33)), LineRecords("TEXT 64 32 Left 2 ;入入\n入"))
    End Sub
End Class
