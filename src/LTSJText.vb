''' <summary>
''' Converts .asc files given on the command line or dropped onto the form, turning each full-width
''' TEXT line into LINE commands drawn from an embedded stroke font. Load and DragDrop both list the
''' paths in ListBox1 and pass them to henkan. henkan splits the KST32B resource into one row per
''' glyph, writes each file to a sibling _J.asc, and uses Chk_HanZenString to choose which TEXT
''' lines to convert. For each character, henkan finds its glyph row by a four-character hex key and
''' passes it to DrawMoji, which turns the row's command bytes into LINE records at the current pen
''' position. Converted TEXT lines are dropped, and the collected LINE records are written after all
''' other lines.
''' </summary>
Public Class LTSJText
    '---ロードイベント---
    Private Sub LTSJText_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim filepath As String()
        Dim index As Integer
        Dim cnt As Integer

        ' Count - 1 becomes the upper bound for ReDim; clamping it to 0 keeps a one-element array
        ' when no arguments are given, so filepath(0) below always exists.
        cnt = My.Application.CommandLineArgs.Count - 1
        If cnt < 0 Then cnt = 0

        ReDim filepath(cnt)
        ' With no arguments this entry stays empty, and the check before henkan then skips
        ' conversion.
        filepath(0) = ""
        index = 0

        For Each path As String In My.Application.CommandLineArgs
            filepath(index) = path
            index += 1
        Next
        ListBox1.Items.AddRange(filepath)

        If filepath(0) <> "" Then
            henkan(filepath)
        End If

    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        LinkLabel1.LinkVisited = True
        ' Opens the web address with the shell's default handler.
        System.Diagnostics.Process.Start("http://samplelab.example/")
    End Sub

    Private Sub LTSJText_DragEnter(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter

        ' Only file drops get the Copy effect; anything else keeps the default None effect, so the
        ' form refuses the drop and DragDrop is not raised.
        If e.Data.GetDataPresent(DataFormats.FileDrop) = False Then
            Return
        End If

        e.Effect = DragDropEffects.Copy

    End Sub

    Private Sub LTSJText_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop

        ' FileDrop data is an array of full paths; every dropped path goes to henkan, which
        ' filters by extension itself.
        Dim fileName As String() = DirectCast(e.Data.GetData(DataFormats.FileDrop), String())

        ' リストボックスに追加する
        ListBox1.Items.AddRange(fileName)

        henkan(fileName)

    End Sub

    Private Sub henkan(filepath As String())


        '---------------------------------------------------------
        '   関数名　:henkan
        '   機能　　:.ascを読み込んで１行ずつ置換、_J.ascを出力	
        '   戻り値　:なし
        '   備考　　:Write用にバイト配列にすると、ダブルコートが入ってしまう
        '   　　　　　テキストデータは一気に読み込んでおく（パフォーマンス向上）
        '   while use [10/15/2015]
        '--------------------------------------------------------
        Dim drwx_text As String                                     '入力テキスト
        Dim FromX, FromY As Integer
        Dim bufTemp As String                                '出力文字列
        Dim chkext, retFolderPath, retFileName, newFilePath As String
        Dim hennkannmoji As String
        Dim sizeFont As Integer
        Dim i, j As Integer
        Dim kstchar, kstchar2 As String
        Dim strleng, s1, s2 As Integer
        Dim startx As String
        Dim textAlign As String
        Dim starty As String
        Dim bytekst(-1) As Byte
        ' Holds the font resource split at line-feed bytes, one glyph per row; each row keeps its
        ' own terminating byte 10 as its last stored column.
        Dim bytefont32(7185, 156) As Byte
        Dim bytekst2(156) As Byte
        Dim fontKey As String
        Dim dstartx As Integer
        Dim dstarty As Integer
        Dim sr As IO.StreamReader
        Dim sw As IO.StreamWriter

        '最初にフォントデータ（Kst32B.dat)から読み込んで配列にセット
        '文字を配列に入れる
        Dim font32o() As Byte = My.Resources.KST32B
        Dim itemp As Integer             '文字位置
        Dim gtemp As Integer
        Dim ltemp As Integer
        Dim ifilelen As Integer

        i = 0
        j = 0
        ' Every byte is copied into the current row; a byte 10 closes the row, so the next byte
        ' starts column 0 of the next row. The resource must fit within the array bounds or the
        ' copy raises an exception.
        For itemp = 0 To font32o.Length - 1
            bytefont32(i, j) = font32o(itemp)
            If font32o(itemp) = 10 Then
                i += 1
                j = 0
            Else
                j += 1
            End If
        Next

        '制御文字(\n)から改行コードを作成
        For gtemp = 0 To filepath.Length - 1

            chkext = System.IO.Path.GetExtension(filepath(gtemp))
            ' Only the exact spellings .asc and .ASC are converted; any other extension, including
            ' mixed case such as .Asc, gets the buzzer sound and no output.
            If chkext = ".asc" Or chkext = ".ASC" Then

                bufTemp = ""

                ' Output goes beside the input as name_J.asc, and StreamWriter with append False
                ' overwrites an existing file of that name.
                retFolderPath = System.IO.Path.GetDirectoryName(filepath(gtemp)) & "\"
                retFileName = System.IO.Path.GetFileNameWithoutExtension(filepath(gtemp)) & "_J.asc"
                newFilePath = retFolderPath & retFileName

                'Shift-JISとして開く
                sr = New System.IO.StreamReader(filepath(gtemp), System.Text.Encoding.GetEncoding("Shift-JIS"))
                sw = New System.IO.StreamWriter(newFilePath, False, System.Text.Encoding.GetEncoding("Shift-JIS"))

                Try
                    'エンディングまで読み込む
                    Do While sr.EndOfStream = False
                        drwx_text = sr.ReadLine()
                        'Sytemポインターに"Text"を見つける
                        If Mid(drwx_text, 1, 4) = "TEXT" Then

                            itemp = drwx_text.IndexOf(";")
                            If itemp > 0 Then

                                '漢字があればの条件に変える（何もない行は　＝False)

                                If Chk_HanZenString(drwx_text, 1) > 0 Then

                                    ' IndexOf is zero-based and Mid is one-based, hence the +1 and +2
                                    ' offsets. "TEXT 64 32 Left 2 ;..." yields startx "64", starty
                                    ' "32", textAlign "Left" and textSize "2". Fields must be separated
                                    ' by single spaces.
                                    s1 = drwx_text.IndexOf(" ", 5)
                                    startx = Mid(drwx_text, 6, s1 - 5)
                                    s2 = drwx_text.IndexOf(" ", s1 + 1)
                                    starty = Mid(drwx_text, s1 + 2, s2 - s1 - 1)

                                    s1 = drwx_text.IndexOf(" ", s2 + 1)
                                    textAlign = Mid(drwx_text, s2 + 2, s1 - s2 - 1)

                                    Dim textSize As String
                                    textSize = Mid(drwx_text, s1 + 2, 1)
                                    ' Takes everything after the semicolon to the end of the line;
                                    ' for example, with the semicolon at index 19 the Mid start is
                                    ' 21, the first character after it.
                                    hennkannmoji = Mid(drwx_text, itemp + 2, drwx_text.Length - itemp - 1)
                                    strleng = hennkannmoji.Length
                                    ' textSize is converted implicitly: "2" gives 1 and "4" gives
                                    ' 3, while "1" gives 0, which the clamp raises to 1, so the
                                    ' scale factor is always at least 1.
                                    sizeFont = textSize - 1       'フォントサイズ0～3
                                    If sizeFont < 1 Then
                                        sizeFont = 1
                                    End If
                                    dstartx = CInt(startx)
                                    dstarty = CInt(starty)
                                    FromX = dstartx   'fromX
                                    If Mid(textAlign, 1, 1) = "V" Then
                                        FromY = dstarty   'fromY
                                    Else
                                        FromY = dstarty
                                    End If
                                    '漢字文字数分以下をループ
                                    '漢字を文字ずつフォント取得のためのフォントデータを取得する
                                    '1文字単位
                                    For s2 = 1 To strleng
                                        kstchar = Mid(hennkannmoji, s2, 1)

                                        ' ISO-2022-JP wraps a full-width character in escape
                                        ' sequences, so it encodes to more than four bytes with
                                        ' the two JIS code bytes at indexes 3 and 4; a half-width
                                        ' ASCII character encodes to one byte.
                                        bytekst = System.Text.Encoding.GetEncoding("ISO-2022-JP").GetBytes(kstchar)
                                        '全角判定(.length>2は全部全角　全体のバイ数は漢字中に半角英数字は一文字一バイト)
                                        If bytekst.Length > 4 Then
                                            ' The key is the hex of those two bytes, so bytes 0x30
                                            ' and 0x21 give "3021", while the half-width branch
                                            ' gives "0020" for a space. ltemp is the advance
                                            ' width: 30 per scale step for full-width and 15 for
                                            ' half-width.
                                            kstchar2 = bytekst(3).ToString("X") & bytekst(4).ToString("X")
                                            ltemp = 30 * sizeFont
                                        Else
                                            kstchar2 = "00" & bytekst(0).ToString("X")
                                            ltemp = 15 * sizeFont
                                        End If

                                        ' Linear search for the row whose first four bytes, read
                                        ' as characters, equal the key; the first match wins. A
                                        ' character with no matching row emits nothing and leaves
                                        ' the pen position unchanged.
                                        For itemp = 0 To 7184
                                            fontKey = Chr(bytefont32(itemp, 0)) & Chr(bytefont32(itemp, 1)) & Chr(bytefont32(itemp, 2)) & Chr(bytefont32(itemp, 3))

                                            If kstchar2 = fontKey Then
                                                ' Copies the matched row into bytekst2; DrawMoji
                                                ' reads only indexes 5 to 155 of it.
                                                For ifilelen = 0 To 155

                                                    bytekst2(ifilelen) = bytefont32(itemp, ifilelen)
                                                Next

                                                ' LINE records build up in bufTemp and are written
                                                ' only after the whole file has been read.
                                                bufTemp += DrawMoji(bytekst2, sizeFont, FromX, FromY)

                                                If Mid(textAlign, 1, 1) = "V" Then
                                                    ' When textAlign starts with "V", characters step 33
                                                    ' units per scale step along Y instead of X.
                                                    FromY += 11 * sizeFont * 3
                                                Else
                                                    ' The horizontal advance is ltemp plus one unit per
                                                    ' scale step, so at scale 1 a full-width character
                                                    ' moves 31 units and a half-width one 16.
                                                    FromX = FromX + 1 * sizeFont + ltemp            'x次の文字へ移動
                                                End If

                                                ' The literal characters \ and n after the current
                                                ' character break the line. This check runs only
                                                ' after a glyph is drawn, so a \n after an unmatched
                                                ' character is looked up as ordinary characters.
                                                If Mid(hennkannmoji, s2 + 1, 2) = "\n" Then         '改行文字か?
                                                    ' Skips the \ and the n; Next then moves on to the
                                                    ' character after them.
                                                    s2 = s2 + 2
                                                    ' Vertical text starts a new column 31 units per
                                                    ' scale step to the left at the original Y;
                                                    ' horizontal text returns to the original X and
                                                    ' moves Y by 33 units per scale step.
                                                    If Mid(textAlign, 1, 1) = "V" Then
                                                        FromY = dstarty
                                                        FromX = FromX - 31 * sizeFont
                                                    Else
                                                        FromX = dstartx
                                                        FromY = FromY + 11 * sizeFont * 3
                                                    End If
                                                End If
                                                Exit For
                                            End If

                                        Next
                                    Next
                                    ' Clearing the line keeps the original TEXT record out of the
                                    ' output; its text now exists only as LINE records.
                                    drwx_text = ""
                                End If
                            End If
                        End If
                        ' Empty input lines are dropped too, not just converted TEXT lines.
                        If drwx_text.Length > 0 Then

                            sw.WriteLine(drwx_text)
                        End If
                    Loop

                    ' All generated LINE records go in one block after every copied line.
                    sw.Write(bufTemp)
                Finally
                    sr.Close()
                    sw.Close()
                End Try

                ' Chime for each converted file and buzzer for each skipped one; Background mode
                ' returns at once without waiting for the sound.
                My.Computer.Audio.Play(My.Resources.チャイム, AudioPlayMode.Background)

            Else
                My.Computer.Audio.Play(My.Resources.ブー, AudioPlayMode.Background)

            End If
        Next gtemp

    End Sub
    '---------------------------------------------------------
    '   関数名　:Chk_HanZenString
    '   機能　　:全角・半角の判定を行う関数
    '   関数　　:PIstrChkstr	:チェック対象
    '           :PIintChktype	:チェック対象	0=全角 1=半角
    '	戻り値　:0=該当無し それ以外=該当した最初の位置
    '
    '---------------------------------------------------------
    Private Function Chk_HanZenString(ByVal PIstrChkstr As String, ByVal PIintChktype As Integer) As Long
        Dim PVobjShiftjis As System.Text.Encoding           'Shift-JIS用
        Dim PVlngChklen As Long                             'チェック対象の総文字数
        Dim PVlngTemp As Long                               'ループ用に使う

        ' Each character is tested on its own: GetByteCount gives 1 for a single-byte Shift_JIS
        ' character and more for a double-byte one.
        PVobjShiftjis = System.Text.Encoding.GetEncoding("Shift_JIS")
        Chk_HanZenString = 0

        PVlngChklen = PIstrChkstr.Length
        ' Returns the 1-based position of the first match, or 0 when there is none or the string
        ' is empty. Type 0 matches single-byte characters and type 1 matches multi-byte ones; any
        ' other type returns 0.
        For PVlngTemp = 1 To PVlngChklen
            If PVobjShiftjis.GetByteCount(Mid(PIstrChkstr, PVlngTemp, 1)) = 1 Then
                If PIintChktype = 0 Then      'これってわからん
                    Chk_HanZenString = PVlngTemp
                    Exit For
                End If
            Else
                If PIintChktype = 1 Then
                    Chk_HanZenString = PVlngTemp
                    Exit For
                End If
            End If

        Next
        '----strの選択領域判定----end
    End Function
    '---------------------------------------------------------
    '   関数名　:DrawMoji
    '   機能　　:フォントデータ（Kst32B.bin)を元に文字を位置X、Y書き込んで
    '　　　　　　指定文字のスケッチを合成、スケッチのコマンドを取得する	
    '   戻り値　:スケッチの１文字分の列	
    '   '	引数1	:フォントデータ
    '   '	引数2	:すけーる	。。。文字サイズ
    '   '	引数3　:横　始点
    '   '	引数4　:縦　始点(Bottom)
    '   備考　　:なし[10/15/2015]
    '--------------------------------------------------------
    Private Function DrawMoji(ByRef mojiFont() As Byte, ByVal siz As Integer, ByVal X As Integer, ByVal Y As Integer) As String
        'fontは最初の１バイトは無視する 文字データは弓形　最初から1バイトから最後まで
        Dim fontmpy As Integer
        ' fontmpy1 is the pen Y, starting at the glyph's bottom edge 32 * siz + Y, and fontmpy is
        ' the pen X, starting at X.
        Dim fontmpy1 As Integer
        Dim fontmpx As Integer
        Dim rettext As String
        Dim i As Integer
        Dim a As Integer
        Dim bufTemp As String
        ' oldx and oldy are the start point of the next LINE; only move, draw and code 126 update
        ' them, and they start at 0.
        Dim oldx As Integer
        Dim oldy As Integer
        '指定高さ
        fontmpx = 32         '１フォント３２行
        'X位置 左
        fontmpy = X
        'y位置 上
        fontmpy1 = fontmpx * siz + Y

        rettext = ""
        bufTemp = ""

        ' Reads command bytes from index 5 to the end of the row, so the four key bytes and index
        ' 4 are never treated as commands. A space byte ends the glyph early.
        For i = 5 To 155
            a = mojiFont(i)
            '改行コード?
            If a = Asc(" ") Then Exit For
            '上移動指定
            If Asc(" ") < a And a < Asc("'") Then
                ' Codes 33 to 38 move the pen X without drawing, at offsets 0 to 5; for example
                ' "#" (35) at siz 1 and X 64 gives (35 - 33) + 64 = 66.
                fontmpy = (a - Asc("!")) * siz + X       'fontmpy=現在の前文字開始位置(X位置)
                rettext &= " movex" & fontmpy

                oldx = fontmpy
                oldy = fontmpy1
            End If

            If Asc("'") < a And a < Asc("@") Then
                ' Codes 40 to 63 continue the move range at offsets 6 to 29, because the base is
                ' one above the lowest code; code 39 matches no range and is ignored.
                fontmpy = (a - Asc("""")) * siz + X       'fontmpy=現在の前文字開始位置(X位置)
                rettext &= " movex" & fontmpy

                oldx = fontmpy
                oldy = fontmpy1
            End If
            If Asc("?") < a And a < Asc("\") Then
                ' Codes 64 to 91 draw a horizontal line at the current Y, from the previous point
                ' to X offsets 0 to 27.
                fontmpy = (a - Asc("@")) * siz + X
                rettext &= " drwx" & fontmpy            'drwx=横に線をえがく
                bufTemp &= "LINE Normal " & oldx & " " & oldy & " " & fontmpy & " " & fontmpy1 & vbCrLf
                oldx = fontmpy
                oldy = fontmpy1
            End If

            If Asc("]") < a And a < Asc("`") Then
                ' Codes 94 and 95 extend the draw range to offsets 28 and 29.
                fontmpy = (a - Asc("B")) * siz + X
                rettext &= " drwx" & fontmpy            'drwx=横に線をえがく
                bufTemp &= "LINE Normal " & oldx & " " & oldy & " " & fontmpy & " " & fontmpy1 & vbCrLf
                oldx = fontmpy
                oldy = fontmpy1
            End If

            If Asc("_") < a And a < Asc("~") Then
                ' Codes 96 to 125 set X offsets 0 to 29 without drawing and, unlike the move
                ' codes, leave oldx and oldy alone, so the next line still starts at the earlier
                ' point.
                fontmpy = (a - Asc("`")) * siz + X
                rettext &= " nextx" & fontmpy           'nextx=横方向に線を書かずに移動
            End If

            If a = Asc("~") Then
                ' Code 126 returns the pen Y to the bottom edge and makes the current point the
                ' next line's start.
                fontmpy1 = fontmpx * siz + Y
                rettext &= " movey" & fontmpy1
                oldx = fontmpy
                oldy = fontmpy1
            End If

            If 160 < a And a < 192 Then
                ' Codes 161 to 191 set Y without drawing, with higher codes giving smaller Y; for
                ' example a = 170 at siz 1 and Y 32 gives (32 - 10) + 32 = 54.
                fontmpy1 = ((fontmpx - (a - 160)) * siz) + Y
                rettext &= " movey" & fontmpy1
                oldx = fontmpy
                oldy = fontmpy1
            End If

            If 191 < a And a < 225 Then
                ' Codes 192 to 224 draw a vertical line at the current X to the new Y, with
                ' offsets running from 32 at code 192 down to 0 at code 224.
                fontmpy1 = ((fontmpx - (a - 192)) * siz) + Y
                rettext &= " drwy" & fontmpy1
                bufTemp &= "LINE Normal " & oldx & " " & oldy & " " & fontmpy & " " & fontmpy1 & vbCrLf
                oldx = fontmpy
                oldy = fontmpy1
            End If
        Next
        ' Only the LINE records are returned, each ending with CR LF.
        Return bufTemp

    End Function

    Private Sub Label2_Click(sender As Object, e As EventArgs) Handles Label2.Click

    End Sub
End Class
