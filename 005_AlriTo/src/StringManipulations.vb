''' <summary>
''' Supplies stateless string helpers for cleaning file names, cutting text around delimiters and
''' shortening paths for display. The filters consult character sets kept as constants: PathASCII as
''' a whitelist, Invalids as a blacklist and WordASCII for splitting into words. Most replacing,
''' removing and filtering funnels through MyReplace, which works left to right and never rescans
''' text it has just inserted. The locate-and-cut functions search case-insensitively, while
''' MyReplace and the helpers built on it default to a case-sensitive match. Several functions catch
''' any exception, log it through PublicValues.LogError and return the input, or for word splitting
''' the input split on spaces.
''' </summary>
Friend Module StringManipulations
    Public Const FileASCII As String =
    " !#$%&'()+,-.0123456789;=@ABCDEFGHIJKLMNOPQRSTUVWXYZ[]^_`abcdefghijklmnopqrstuvwxyz{}~ ¡¢£¤¥¦§¨©ª«¬" &
          ChrW(173) &
          "®¯°±²³´µ¶·¸¹º»¼½¾¿ÀÁÂÃÄÅÆÇÈÉÊËÌÍÎÏÐÑÒÓÔÕÖ×ØÙÚÛÜÝÞßàáâãäåæçèéêëìíîïðñòóôõö÷øùúûüýþÿ"

    ''' <summary>
    ''' Differs from FileASCII by also allowing ':' and '\', so drive letters and directory
    ''' separators survive FilterPathASCII.
    ''' </summary>
    Public Const PathASCII As String =
    " !#$%&'()+,-.0123456789:;=@ABCDEFGHIJKLMNOPQRSTUVWXYZ[\]^_`abcdefghijklmnopqrstuvwxyz{}~" &
          ChrW(160) &
          "¡¢£¤¥¦§¨©ª«¬" &
          ChrW(173) &
          "®¯°±²³´µ¶·¸¹º»¼½¾¿ÀÁÂÃÄÅÆÇÈÉÊËÌÍÎÏÐÑÒÓÔÕÖ×ØÙÚÛÜÝÞßàáâãäåæçèéêëìíîïðñòóôõö÷øùúûüýþÿ"

    ''' <summary>
    ''' Characters that FilterFileASCII turns into spaces; unlike NonPathASCII it includes the
    ''' backslash and the semicolon.
    ''' </summary>
    Public Const Invalids As String = """\/:*?<>|;"

    ''' <summary>
    ''' Word characters for ReplaceInvalidWordASCII: digits, ASCII letters, underscore and every
    ''' code from 188 through 255; any other character counts as a separator.
    ''' </summary>
    Public Const WordASCII As String =
    "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ_abcdefghijklmnopqrstuvwxyz" &
          ChrW(188) &
          ChrW(189) &
          ChrW(190) &
          ChrW(191) &
          ChrW(192) &
          ChrW(193) &
          ChrW(194) &
          ChrW(195) &
          ChrW(196) &
          ChrW(197) &
          ChrW(198) &
          ChrW(199) &
          ChrW(200) &
          ChrW(201) &
          ChrW(202) &
          ChrW(203) &
          ChrW(204) &
          ChrW(205) &
          ChrW(206) &
          ChrW(207) &
          ChrW(208) &
          ChrW(209) &
          ChrW(210) &
          ChrW(211) &
          ChrW(212) &
          ChrW(213) &
          ChrW(214) &
          ChrW(215) &
          ChrW(216) &
          ChrW(217) &
          ChrW(218) &
          ChrW(219) &
          ChrW(220) &
          ChrW(221) &
          ChrW(222) &
          ChrW(223) &
          ChrW(224) &
          ChrW(225) &
          ChrW(226) &
          ChrW(227) &
          ChrW(228) &
          ChrW(229) &
          ChrW(230) &
          ChrW(231) &
          ChrW(232) &
          ChrW(233) &
          ChrW(234) &
          ChrW(235) &
          ChrW(236) &
          ChrW(237) &
          ChrW(238) &
          ChrW(239) &
          ChrW(240) &
          ChrW(241) &
          ChrW(242) &
          ChrW(243) &
          ChrW(244) &
          ChrW(245) &
          ChrW(246) &
          ChrW(247) &
          ChrW(248) &
          ChrW(249) &
          ChrW(250) &
          ChrW(251) &
          ChrW(252) &
          ChrW(253) &
          ChrW(254) &
          ChrW(255)

    ''' <summary>
    ''' Compares the first Len(c) characters of s with c, case-insensitively by default; an empty c
    ''' always matches, and an s shorter than a non-empty c never does.
    ''' </summary>
    Public Function IsPrefix(ByRef s As String,
                             ByRef c As String,
                             Optional ByRef compare As CompareMethod = CompareMethod.Text) As Boolean
        Return (StrComp(Left$(s, Len(c)), c, compare) = 0)
    End Function
    ''' <summary>
    ''' Cuts Len(c) characters off the front only after IsPrefix confirms them, so with the default
    ''' Text compare RemovePrefix("ABCdef", "abc") gives "def".
    ''' </summary>
    Public Function RemovePrefix(ByRef s As String,
                                 ByRef c As String,
                                 Optional ByRef compare As CompareMethod = CompareMethod.Text) As String
        If IsPrefix(s, c, compare) Then Return Right$(s, Len(s) - Len(c))
        Return s
    End Function
    ''' <summary>
    ''' Cuts Source into consecutive pieces of Length characters, the last possibly shorter:
    ''' "abcdefg" with Length 3 gives "abc", "def", "g". An empty Source yields a one-element array
    ''' holding an empty string.
    ''' </summary>
    Public Function LenSplit(ByVal Source As String,
                             ByRef Length As Integer,
                             Optional ByRef MaxLines As Integer = 0) As String()

        Dim NewLen As Integer = Len(Source) \ Length
        Dim result() As String
        Dim LineCount As Integer
        ' Rounds the piece count up so a trailing remainder gets its own piece; 7 characters with
        ' Length 3 give 2 and then 3.
        If Len(Source) Mod Length <> 0 Then NewLen += 1

        ' With MaxLines 2, Length 3 and 10 characters, NewLen becomes 2 and Source is cut to 6
        ' characters, giving two full pieces.
        If MaxLines > 0 AndAlso MaxLines < NewLen Then
            NewLen = MaxLines
            Source = Left$(Source, NewLen * Length)
        End If
        If NewLen = 0 Then
            ReDim result(0)
            result(0) = ""
        Else
            ReDim result(NewLen - 1)
            Dim lastLen As Integer
            For LineCount = 0 To NewLen - 1
                ' Each pass takes the front Length characters and then keeps only what follows
                ' them for the next pass.
                result(LineCount) = Left$(Source, Length)
                lastLen = max(Len(Source) - Length, 0)
                Source = Right$(Source, lastLen)
            Next
        End If
        LenSplit = result
    End Function
    'Returns lengte 0 als niet nodig.
    '
    Public Function InsertBeforeExtension(ByRef Original As String, ByRef ToInsert As String) As String

        ' p is the length of the part before the last dot anywhere in the string; for "a.txt" with
        ' "_1" it is 1, giving "a" & "_1" & ".txt" = "a_1.txt".
        Dim p As Integer = InStrRev(Original, ".") - 1

        If p = -1 Then
            InsertBeforeExtension = ""
        Else
            InsertBeforeExtension = Left(Original, p) & ToInsert & Right$(Original, Len(Original) - p)
        End If

    End Function
    ''' <summary>
    ''' Strips every trailing character that appears in Chars: "abc..." with "." gives "abc", and a
    ''' Source made only of such characters gives "". compare defaults to 0, the Binary method; Text
    ''' also treats ASCII letters of either case as matching.
    ''' </summary>
    Public Function DeleteAllCharsRev(ByRef Source As String, ByRef Chars As String, Optional ByRef compare As CompareMethod = 0&) As String
        Dim i, lastpos As Integer
        Dim CharC As Integer

        ' Lookup table indexed by the Asc code of each character, so a membership test costs one
        ' array read instead of a search through Chars.
        Dim CharsFound(0 To 255) As Boolean
        ' The early return keeps the loop below from reading position 0 of an empty string.
        If Len(Source) = 0 Then
            DeleteAllCharsRev = ""
            Exit Function
        End If
        For i = 0 To 255
            CharsFound(i) = False
        Next

        For i = 1 To Len(Chars)
            CharC = Asc(Mid$(Chars, i, 1))
            CharsFound(CharC) = True

            ' Under Text compare both cases of an ASCII letter are flagged, so "x" also flags "X";
            ' letters outside A–Z keep their exact case.
            If compare = CompareMethod.Text Then
                If CharC >= Asc("a") And CharC <= Asc("z") Then
                    CharsFound(CharC + Asc("A") - Asc("a")) = True
                End If
                If CharC >= Asc("A") And CharC <= Asc("Z") Then
                    CharsFound(CharC + Asc("a") - Asc("A")) = True
                End If
            End If

        Next

        lastpos = Len(Source)
        Do While CharsFound(Asc(Mid$(Source, lastpos, 1)))
            lastpos = lastpos - 1

            ' Stops once every character has been consumed, leaving lastpos 0 so Left$ returns an
            ' empty string.
            If lastpos = 0 Then
                Exit Do
            End If
        Loop

        DeleteAllCharsRev = Left$(Source, lastpos)

    End Function

    ''' <summary>
    ''' Mirror of DeleteAllCharsRev for the front of the string: "--ab" with "-" gives "ab". The
    ''' same case rules for compare apply.
    ''' </summary>
    Public Function DeleteAllStartChars(ByRef Source As String, ByRef Chars As String, Optional ByRef compare As CompareMethod = 0&) As String
        Dim i, lastpos As Integer
        Dim CharC As Integer
        Dim CharsFound(0 To 255) As Boolean

        For i = 0 To 255
            CharsFound(i) = False
        Next

        For i = 1 To Len(Chars)
            CharC = Asc(Mid$(Chars, i, 1))
            CharsFound(CharC) = True

            If compare = CompareMethod.Text Then
                If CharC >= Asc("a") And CharC <= Asc("z") Then
                    CharsFound(CharC + Asc("A") - Asc("a")) = True
                End If
                If CharC >= Asc("A") And CharC <= Asc("Z") Then
                    CharsFound(CharC + Asc("a") - Asc("A")) = True
                End If
            End If

        Next

        lastpos = 1
        ' Like with an empty pattern matches only an empty string, so the scan is skipped for an
        ' empty Source and the result is Right$(Source, 0).
        If Not Source Like "" Then
            Do While CharsFound(Asc(Mid$(Source, lastpos, 1)))
                lastpos = lastpos + 1

                ' When every character matched, lastpos ends at Len + 1 and Right$ below takes
                ' zero characters.
                If lastpos = Len(Source) + 1 Then
                    Exit Do
                End If
            Loop
        End If

        ' lastpos is the first kept position, so Len - lastpos + 1 characters remain; for "--ab"
        ' lastpos is 3 and 2 characters are kept.
        DeleteAllStartChars = Right$(Source, Len(Source) - lastpos + 1)
    End Function
    ''' <summary>
    ''' Returns the separator to append before a further name: "\" for "C:\Data" but "" for
    ''' "C:\Data\".
    ''' </summary>
    Public Function GetDirSep(ByRef DirectoryName As String) As String
        GetDirSep = "\"
        If StrComp(Right(DirectoryName, 1), GetDirSep) = 0 Then GetDirSep = ""
    End Function
    ''' <summary>
    ''' True when Search does not occur in Source, ignoring case; an empty Search is found at
    ''' position 1, so the result is then False.
    ''' </summary>
    Public Function StrNotIn(ByRef Source As String, ByRef Search As String) As Boolean
        StrNotIn = (InStr(1, Source, Search, CompareMethod.Text) = 0)
    End Function
    '
    ' Routine for the removal of an extenstion.
    '
    Public Function DeleteExtension(ByRef Source As String,
                                    ByRef Extension As String) As String
        Dim l, e As Integer
        l = Len(Source)
        e = Len(Extension)
        ' Removes Extension only when Source ends with it, ignoring case: "Song.MP3" with ".mp3"
        ' gives "Song"; otherwise Source comes back unchanged.
        If e <= l AndAlso
            StrComp(Right(Source, e), Extension, CompareMethod.Text) = 0 Then
            Return Left(Source, l - e)
        Else
            Return Source
        End If
    End Function
    ''' <summary>
    ''' Returns the tail of Source starting at the last case-insensitive occurrence of Where, or
    ''' just after it when Include is False: "a/b/c" with "/" gives "/c", or "c" when Include is
    ''' False.
    ''' </summary>
    Public Function GetFromWhereRev(ByRef Source As String, ByRef Where As String,
                                    Optional ByRef Include As Boolean = True) As String
        Dim total As Integer = InStrRev(Source, Where, -1, CompareMethod.Text)
        ' total becomes the number of leading characters to drop. When Where is absent InStrRev
        ' gives 0, total becomes -1, and Right of Len + 1 characters returns the whole Source; a
        ' match at position 1 with Include True gives total 0 and also the whole Source.
        If (Include = False And total <> 0) Then
            total = total + Len(Where) - 1
        Else
            total = total - 1
        End If
        If total <> 0 Then
            GetFromWhereRev = Right(Source, Len(Source) - total)
        Else
            GetFromWhereRev = Source
        End If
    End Function
    ''' <summary>
    ''' Same as GetFromWhereRev but from the first occurrence: GetFromWhere("C:\Data\x", "C:\",
    ''' False) drops 3 characters and returns "Data\x", which is how GetShortenedPath isolates the
    ''' part after the drive.
    ''' </summary>
    Public Function GetFromWhere(ByRef Source As String, ByRef Where As String,
                                 Optional ByRef Include As Boolean = True) As String
        Dim total As Integer = InStr(1, Source, Where, CompareMethod.Text)
        If (Include = False And total <> 0) Then
            total = total + Len(Where) - 1
        Else
            total = total - 1
        End If
        If total <> 0 Then
            GetFromWhere = Right(Source, Len(Source) - total)
        Else
            GetFromWhere = Source
        End If
    End Function
    ''' <summary>
    ''' Returns what follows the first case-insensitive match of What, or "" when there is none,
    ''' whereas GetFromWhere returns the whole Source in that case.
    ''' </summary>
    Public Function GetFromNew(ByRef Source As String, ByRef What As String) As String
        Dim spos As Short
        spos = InStr(1, Source, What, CompareMethod.Text)
        If spos > 0 Then
            ' Len(What) + spos is the first position after the match: for "key=val" and "=" it is
            ' 5, giving "val".
            GetFromNew = Mid$(Source, Len(What) + spos)
        Else
            GetFromNew = ""
        End If
    End Function
    ''' <summary>
    ''' Keeps the text before the first case-insensitive match of Where, or through the match when
    ''' Include is True: "abc-def" with "-" gives "abc" or "abc-". A missing Where leaves Source
    ''' unchanged.
    ''' </summary>
    Public Function RemoveFromWhere(ByRef Source As String, ByRef Where As String, Optional ByRef Include As Boolean = False) As String
        Dim spos As Integer
        spos = InStr(1, Source, Where, CompareMethod.Text)

        If spos > 0 Then
            If Include Then
                spos = spos + Len(Where) - 1
            Else
                spos = spos - 1
            End If
            RemoveFromWhere = Left(Source, spos)
        Else
            RemoveFromWhere = Source
        End If

    End Function
    ''' <summary>
    ''' Works like RemoveFromWhere but cuts at the last match: "a.b.c" with "." gives "a.b".
    ''' </summary>
    Public Function RemoveFromWhereRev(ByRef Source As String, ByRef Where As String, Optional ByRef Include As Boolean = False) As String
        Dim spos As Integer
        spos = InStrRev(Source, Where, -1, CompareMethod.Text)

        If spos > 0 Then
            If Include Then
                spos = spos + Len(Where) - 1
            Else
                spos = spos - 1
            End If

            RemoveFromWhereRev = Left(Source, spos)
        Else
            RemoveFromWhereRev = Source
        End If

    End Function
    ''' <summary>
    ''' Keeps the text before the first case-insensitive match of What, or all of Source when there
    ''' is none; any exception is logged and Source returned.
    ''' </summary>
    Public Function RemoveFromNew(ByRef Source As String, ByRef What As String) As String
        Try
            Dim spos As Short
            spos = InStr(1, Source, What, CompareMethod.Text)

            If spos > 0 Then
                RemoveFromNew = Left(Source, spos - 1)
            Else
                RemoveFromNew = Source
            End If

        Catch ex As Exception
            PublicValues.LogError(ex.Message, "RemoveFromNew")
            RemoveFromNew = Source
        End Try

    End Function
    ''' <summary>
    ''' Applies What(i) to By(i) pairs in index order, each to the previous result, so a later What
    ''' can match text that an earlier By inserted.
    ''' </summary>
    Public Function ReplaceMultiple(ByRef Source As String,
                                    ByRef What() As String,
                                    ByRef By() As String) As String

        Dim lcv As Integer
        ReplaceMultiple = Source

        For lcv = max(LBound(What), LBound(By)) To min(UBound(What), UBound(By))
            ReplaceMultiple = MyReplace(ReplaceMultiple, What(lcv), By(lcv))
        Next
    End Function
    ''' <summary>
    ''' Replaces each entry of What by the same By, in array order and case-sensitively unless
    ''' compare is Text.
    ''' </summary>
    Public Function ReplaceMultipleForOne(ByRef Source As String,
                                          ByRef What() As String, ByRef By As String, Optional ByRef compare As CompareMethod = CompareMethod.Binary) As String
        Dim lcv As Integer
        ReplaceMultipleForOne = Source

        For lcv = LBound(What) To UBound(What)
            ReplaceMultipleForOne = MyReplace(ReplaceMultipleForOne, What(lcv), By, compare)
        Next
    End Function
    Public Function RemoveMultiple(ByRef Source As String,
                                   ByRef What() As String, Optional ByRef compare As CompareMethod = CompareMethod.Binary) As String
        RemoveMultiple = ReplaceMultipleForOne(Source, What, "", compare)
    End Function
    ''' <summary>
    ''' Deletes every case-sensitive occurrence of What.
    ''' </summary>
    Public Function Remove(ByRef Source As String, ByRef What As String) As String
        Remove = MyReplace(Source, What, "")
    End Function
    ''' <summary>
    ''' Replaces characters that are invalid in file names and control characters, and reduces double spaces.
    ''' </summary>
    ''' <param name="SNameIn">String to convert.</param>
    ''' <returns>Converted string</returns>
    Friend Function FilterName(ByVal SNameIn As String) As String
        Try
            Dim SName As String
            Dim FromText As String
            Dim ToText As String

            ' Invalid file-name characters become spaces first, so the space collapsing below also
            ' absorbs the gaps they leave; the codes 0 through 31 then become "_".
            SName = FilterFileASCII(SNameIn)

            SName = RemoveControlChars(SName, "_")

            FromText = "  "
            ToText = " "
            SName = MyReplace(SName, FromText, ToText)

            ' A single pass cannot collapse every run, because MyReplace resumes searching after
            ' the text it inserted: three spaces become two after the first pass and one after
            ' this second pass.
            FromText = "  "
            ToText = " "
            SName = MyReplace(SName, FromText, ToText)


            FilterName = SName
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "FilterName")
            Return SNameIn
        End Try
    End Function
    ''' <summary>
    ''' Replace string
    ''' </summary>
    ''' <param name="What">text to search</param>
    ''' <param name="By">tekst for replacment</param>
    Public Function MyReplace(ByRef Source As String,
                              ByRef What As String, ByRef By As String, Optional ByRef compare As CompareMethod = CompareMethod.Binary) As String
        Try
            Dim lcv As Integer
            Dim Postemp As String

            lcv = InStr(1, Source, What, compare)
            Postemp = Source

            ' Each match is spliced out and the search resumes at lcv + Len(By), just past the
            ' inserted text, so a By containing What is not replaced again: "a&b" with "&" to "&&"
            ' gives "a&&b" and stops.
            Do While lcv > 0
                ' Right keeps Len - lcv - Len(What) + 1 characters, everything after the match;
                ' for "a&b" at lcv 2 that is 3 - 2 - 1 + 1 = 1 character, "b".
                Postemp = Left(Postemp, lcv - 1) & By & Right(Postemp, Len(Postemp) - lcv - Len(What) + 1)
                lcv = InStr(lcv + Len(By), Postemp, What, compare)
            Loop

            MyReplace = Postemp
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "MyReplace")
            Return Source
        End Try
    End Function
    ''' <summary>
    ''' Removes, rather than replaces, every character that is not in PathASCII.
    ''' </summary>
    Public Function FilterPathASCII(InitialValue As String) As String


        Return FilterValidChars(InitialValue, PathASCII)

    End Function

    ''' <summary>
    ''' Replaces each character of Invalids with a space; nothing is removed, so the length stays
    ''' the same.
    ''' </summary>
    Public Function FilterFileASCII(InitialValue As String) As String
        Dim InvalidChars As String

        InvalidChars = Invalids

        Return FilterInvalidChars(InitialValue, InvalidChars)

    End Function
    ''' <summary>
    ''' Splits text into words: each character outside WordASCII becomes a space, the ends are
    ''' trimmed and runs of spaces are collapsed before splitting on single spaces. "rock &amp;
    ''' roll!" becomes "rock   roll", then "rock roll", then {"rock", "roll"}; an empty result
    ''' splits into one empty string.
    ''' </summary>
    Friend Function ReplaceInvalidWordASCII(InitialValue As String) As String()
        Try
            Dim SW As String
            SW = ""
            For I As Integer = 0 To InitialValue.Length - 1
                If WordASCII.IndexOf(InitialValue.Substring(I, 1)) < 0 Then
                    SW = SW & " "
                Else
                    SW = SW & InitialValue.Substring(I, 1)
                End If
            Next
            SW = SW.Replace(ChrW(8203), "")
            SW = SW.Trim
            If SW <> "" AndAlso Not (Asc(SW) = 63) Then
                ' Repeats until no double space remains, since one String.Replace pass turns four
                ' spaces into two.
                While SW.IndexOf("  ") >= 0
                    SW = SW.Replace("  ", " ")
                End While
            End If
            Return SW.Split({" "c})
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "ReplaceInvalidWordASCII")
            Return InitialValue.Split({" "c})
        End Try

    End Function
    ''' <summary>
    ''' Turns each character listed in InvalidChars into a space, one case-sensitive MyReplace pass
    ''' per listed character.
    ''' </summary>
    Public Function FilterInvalidChars(ByRef Source As String,
                                       ByRef InvalidChars As String) As String
        Dim i As Short
        FilterInvalidChars = Source

        For i = 1 To Len(InvalidChars)
            FilterInvalidChars = MyReplace(FilterInvalidChars, Mid$(InvalidChars, i, 1), " ")
        Next
    End Function
    ''' <summary>
    ''' Keeps only the characters whose Asc code is flagged from ValidChars, preserving their order;
    ''' an empty Source or ValidChars gives "".
    ''' </summary>
    Public Function FilterValidChars(ByRef Source As String, ByRef ValidChars As String) As String
        Dim ValueC As String
        FilterValidChars = ""

        If Source Like "" Then Exit Function
        If ValidChars Like "" Then Exit Function
        Dim i As Integer, TempStr As String

        TempStr = ""

        Dim CharsFound(0 To 255) As Boolean
        For i = 1 To 255
            CharsFound(i) = False
        Next
        For i = 1 To Len(ValidChars)
            CharsFound(Asc(pakchar(ValidChars, i))) = True
        Next

        For i = 1 To Len(Source)
            ValueC = pakchar(Source, i)

            If CharsFound(Asc(ValueC)) Then
                TempStr = TempStr & ValueC
            End If
        Next

        FilterValidChars = TempStr
    End Function
    ''' <summary>
    ''' Deletes every occurrence of each single character in Char_Source, case-sensitively.
    ''' </summary>
    Public Function DeleteAllChars(ByRef Source As String, ByRef Char_Source As String) As String
        Dim ValueC As String
        Dim i As Integer
        DeleteAllChars = Source

        For i = 1 To Len(Char_Source)
            ValueC = pakchar(Char_Source, i)

            DeleteAllChars = Remove(DeleteAllChars, ValueC)
        Next
    End Function
    ''' <summary>
    ''' Returns one character at 1-based position l, or "" past the end.
    ''' </summary>
    Public Function pakchar(ByRef s As String, ByRef l As Integer) As String
        pakchar = Mid$(s, l, 1)
    End Function
    ''' <summary>
    ''' What becomes part of a Like pattern, so any *, ?, # or [ ] in it act as wildcards rather
    ''' than literal text; case handling follows the file's Option Compare setting.
    ''' </summary>
    Public Function Contains(ByRef Source As String, ByRef What As String) As Boolean
        Contains = Source Like "*" & What & "*"
    End Function
    ''' <summary>
    ''' Trims the part before the last occurrence of Search to MaxLength characters and keeps Search
    ''' and everything after it whole: "LongName.mp3" with "." and 4 gives "Long.mp3". A negative
    ''' MaxLength returns orig; a missing or empty Search just truncates.
    ''' </summary>
    Public Function ReplaceMaintainingRev(orig As String, Search As String, MaxLength As Integer) As String
        If Math.Sign(MaxLength) = -1 Then Return orig
        If Len(Search) = 0 Then Return Left(orig, MaxLength)
        If Len(orig) < Len(Search) Then Return Left(orig, MaxLength)

        Dim splitLoc As Integer = InStrRev(orig, Search) - 1

        If splitLoc <> -1 Then
            Dim last As String = Right(orig, Len(orig) - splitLoc)
            Return Left(Left(orig, splitLoc), MaxLength) & last
        Else
            Return Left(orig, MaxLength)
        End If
    End Function
    ''' <summary>
    ''' shortens the string sPath
    ''' </summary>
    ''' <returns>shortend path es string</returns>
    ''' <remarks>sPath=eg. C:\Data\..\Data3.mdb; MaxDirs 2 (me num of mapes\); Result: C:\..\Data3.mdb</remarks>
    Public Function GetShortenedPath(ByRef sPath As String, ByRef MaxDirs As Integer) As String
        Try

            Dim sx As String
            Dim sDir As String
            Dim DirSep As String
            Dim p1 As String
            Dim MaxDirss As Integer
            Dim p2 As String
            Dim rx As String

            sx = sPath
            sDir = ""
            DirSep = "\"
            p1 = ""
            p2 = ""
            MaxDirss = MaxDirs

            If sx.StartsWith(FileDirLib.GetDriveLetter(sx, True) & ":\") Then
                p1 = FileDirLib.GetDriveLetter(sx, True) & ":\"

                If sx <> p1 Then
                    sx = M2FLib.GoodPath(sx, False, "\")
                End If

                p2 = p1

                rx = GetFromWhere(sx, p1, False)

                Dim SplitRX As String() = Split(rx, DirSep)
                ' With fewer segments than MaxDirs there is nothing to elide, so the path is
                ' returned whole.
                If SplitRX.Length < MaxDirss Then Return ShowAmpersand(sx)

                ' If rx is A\B\C\f.mdb and MaxDirs is 2, the loop takes f.mdb and C, building sDir
                ' "\C\f.mdb", and the result is the drive prefix, "..." and "\C\f.mdb".
                For i As Integer = SplitRX.Length - 1 To SplitRX.Length - MaxDirss Step -1
                    sDir = DirSep & SplitRX(i) & sDir
                Next

                ' If the kept segments already make up the whole path, as when it has exactly
                ' MaxDirs segments, eliding would only add "...", so the path is returned as is.
                If p1.Replace(DirSep, "") & sDir = sx Then Return ShowAmpersand(sx)
                ' ShowAmpersand doubles any "&" so a control that uses "&" as an access-key marker
                ' shows it literally.
                Return p2 & "..." & ShowAmpersand(sDir)
            End If

            'If the path is an https address, do the same as above
            If sx.Length > "https://".Length Then
                sx = M2FLib.GoodPath(sx, False, "\")
                ' Only an https address has a scheme to skip; any other path is shown whole.
                If Not sx.StartsWith("https://", StringComparison.OrdinalIgnoreCase) Then Return sx

                DirSep = "/"
                p1 = "https://"
                MaxDirss = MaxDirs - 2

                p2 = sx.Substring(p1.Length)
                ' An address with no "/" after the scheme has no path to shorten.
                If p2.Contains(DirSep) = False Then Return sx

                Dim SplitRX As String() = Split(p2.Substring(p2.IndexOf(DirSep) + 1), DirSep)
                If SplitRX.Length < MaxDirss Then Return ShowAmpersand(sx)

                For i As Integer = SplitRX.Length - 1 To SplitRX.Length - MaxDirss Step -1
                    sDir = DirSep & SplitRX(i) & sDir
                Next

                ' The host part alone, between the scheme and the first "/", forms the prefix
                ' shown before "...".
                p2 = sx.Substring(p1.Length)
                p2 = p2.Substring(0, p2.IndexOf(DirSep))
                p2 = M2FLib.GoodPath(p1 & p2, True, "\")

                Return p2 & "..." & ShowAmpersand(sDir)
            End If

            Return sPath
        Catch ex As Exception
            PublicValues.LogError(ex.Message, "GetShortenedPath")
            Return sPath
        End Try
    End Function

    ''' <summary>
    ''' Chr maps codes 160 through 255 through the current ANSI code page, so the characters
    ''' produced there depend on system settings.
    ''' </summary>
    Public Function AllASCII() As String
        Dim i As Integer, S As String

        'the first few aren't normaly used in files, but many
        'languages behave badly when faced with these
        S = ChrW(8) & ChrW(9) & ChrW(10) & ChrW(13)
        For i = 32 To 126
            S = S & Chr(i)
        Next
        For i = 160 To 255
            S = S & Chr(i)
        Next
        AllASCII = S
    End Function

    ''' <summary>
    ''' Adds the backslash to NonPathASCII, because a file name may not contain the separator that a
    ''' path needs.
    ''' </summary>
    Public Function NonFileASCII() As String
        NonFileASCII = NonPathASCII() & "\"
    End Function

    Public Function NonPathASCII() As String

        '----- problem characters
        NonPathASCII = ChrW(8) & ChrW(9) & ChrW(10) & ChrW(13)


        '----- characters that are not legal in Windows or Netscape paths
        NonPathASCII = NonPathASCII & "/:*?""<>|"
    End Function

    ''' <summary>
    ''' Returns the input untouched when it has no "&amp;"; otherwise every "&amp;" is doubled,
    ''' which MyReplace does without rescanning the inserted pair.
    ''' </summary>
    Public Function ShowAmpersand(ByVal InputString_Renamed As String) As String
        If InStr(InputString_Renamed, "&") = 0 Then
            ShowAmpersand = InputString_Renamed
            Exit Function
        End If
        ShowAmpersand = MyReplace(InputString_Renamed, "&", "&&")
    End Function

    ''' <summary>
    ''' Replaces each code 0 through 31 with ReplaceChar, one MyReplace pass per code; an empty
    ''' input returns "" at once.
    ''' </summary>
    Public Function RemoveControlChars(ByVal InputString_Renamed As String, Optional ByVal ReplaceChar As String = "_") As String
        Const a = 0
        Const b = 31
        'the following characters are intentionally not on the returned string:
        '$08 BACKSPACE
        '$09 TAB
        '$0A LINE FEED
        '$0D CR

        Dim i As Short 'loop counter
        RemoveControlChars = InputString_Renamed
        If RemoveControlChars Like "" Then Return ""
        For i = a To b
            RemoveControlChars = MyReplace(RemoveControlChars, Chr(i), ReplaceChar)
        Next i
    End Function
    ''' <summary>
    ''' Builds one regex character class from the .NET lists of invalid file-name and path
    ''' characters, passed through Regex.Escape, and replaces each match with replacement; the
    ''' default deletes them.
    ''' </summary>
    Friend Function RemoveIllegalFileNameChars(input As String, Optional replacement As String = "") As String
        Dim regexSearch As String =
        New String(IO.Path.GetInvalidFileNameChars()) & New String(IO.Path.GetInvalidPathChars())
        Dim r As New Text.RegularExpressions.Regex(String.Format("[{0}]", Text.RegularExpressions.Regex.Escape(regexSearch)))
        Return r.Replace(input, replacement)
    End Function
End Module
