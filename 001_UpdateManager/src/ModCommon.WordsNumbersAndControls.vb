' Shared helpers used across the program: word classification against fixed upper-case word lists,
' integer clamping, rounding and random-number helpers, number-to-text conversion, and small
' Windows Forms routines for combo boxes, checked lists, button styling and control lookup. The
' word checks are independent lookups that IsCommonWord chains together, and IsWordContraction
' builds on IsWordPossessive. The random helpers all draw through RandomGet, which calls Randomize
' before each draw, and RandomGetUsed keeps drawing until it finds a value not yet marked in its
' Used argument. NumericToEnglish splits a number into three-digit groups and hands each group to
' private helpers for hundreds, tens and digits. The button routines depend on the shared
' FrmBitmaps.Iml16x16 image list and find their buttons through FindControlRecursive.
Partial Module ModCommon

#Region "Globals"

#End Region

#Region "Words"

    ''' <summary>
    ''' Returns True when Arg matches any of eight category lists, tried in the order intro,
    ''' article, conjunction, preposition, pronoun, verb, adverb, deity; IsWordPossessive is not
    ''' consulted. For example "the" stops at the article test, while "Hello" fails all eight and
    ''' returns False.
    ''' </summary>
    Public Function IsCommonWord(Arg As String) As Boolean
        'CHKCMPWORD
        'Version 5.

        ' Check 5 letter words for a list of common words.
        ' If the word is on the list, return TRUE;
        ' else return FALSE.

        'Version 6

        ' Check all words for a list of common words.
        ' If the word is on the list, return TRUE
        ' All other words return falseF

        'Version

        'Expanded to 7 common word types.
        'IsCommonWordIntro(word)
        'IsCommonWordArticle(word)
        'IsCommonWordConjunction(word)
        'IsCommonWordPreposition(word)
        'IsCommonWordPronoun(word)
        'IsCommonWordVerb(word)
        'IsCommonWordAdverb(word)

        Dim X As Boolean = True
        ' Y is fixed at True, so each condition below reads as "this category returned True"; the
        ' first True ends the chain without calling the remaining checks, and the empty branches
        ' leave X at True.
        Dim Y As Boolean = x

        If y = IsCommonWordIntro(Arg) Then
        ElseIf y = IsCommonWordArticle(Arg) Then
        ElseIf y = IsCommonWordConjunction(Arg) Then
        ElseIf y = IsCommonWordPreposition(Arg) Then
        ElseIf y = IsCommonWordPronoun(Arg) Then
        ElseIf y = IsCommonWordVerb(Arg) Then
        ElseIf y = IsCommonWordAdverb(Arg) Then
        ElseIf y = IsCommonWordDeity(Arg) Then
        Else
            ' Reached only when all eight category checks returned False.
            X = False
        End If

        Return X
    End Function

    ''' <summary>
    ''' Each list function follows this pattern: Arg is upper-cased and compared by exact equality
    ''' against upper-case entries, so "Said" matches but "said," with a trailing comma does not.
    ''' </summary>
    Public Function IsCommonWordIntro(Arg As String) As Boolean
        'IsCommonWordIntro()

        Dim X As Boolean
        Dim Wordlist() As String = {
            "ANSWER", "ANSWERED", "ANSWERS", "ANSWERING",
            "ASK", "ASKED", "ASKS", "ASKING",
            "REPLY", "REPLIED", "REPLIES", "REPLYING",
            "SAY", "SAID", "SAYS", "SAYING"
        }

        ' VB compares a Nothing string as equal to "", so Nothing and empty input both skip the
        ' lookup and leave X at its default False, without ToUpper ever being called on Nothing.
        If Not Arg = "" Then X = Array.IndexOf(Wordlist, Arg.ToUpper) >= 0

        Return X
    End Function

    Public Function IsCommonWordArticle(Arg As String) As Boolean
        'IsCommonWordArticle()

        Dim X As Boolean
        Dim Wordlist() As String = {
            "A", "AN", "THE"
        }

        If Not Arg = "" Then X = Array.IndexOf(Wordlist, Arg.ToUpper) >= 0

        Return X
    End Function

    Public Function IsCommonWordConjunction(Arg As String) As Boolean
        'IsCommonWordConjunction()

        Dim X As Boolean
        ' BEFORE, BUT, FOR, SINCE, THAN and UNTIL also appear in the preposition list; for
        ' IsCommonWord the overlap only decides which check matches first, not the result.
        Dim Wordlist() As String = {
            "ALTHOUGH", "ALSO", "AND", "AS", "BECAUSE", "BEFORE",
            "BUT",
            "EVEN",
            "FOR",
            "IF",
            "NOR",
            "ONCE", "OR",
            "SINCE", "SO",
            "THAN", "THAT", "THOUGH", "TILL", "UNLESS", "UNTIL",
            "WHAT", "WHEN", "WHENEVER", "WHEREVER", "WHETHER", "WHILE",
            "YET"
        }

        If Not Arg = "" Then X = Array.IndexOf(Wordlist, Arg.ToUpper) >= 0

        Return X
    End Function

    Public Function IsCommonWordPreposition(Arg As String) As Boolean
        'IsCommonWordPreposition()

        Dim X As Boolean
        Dim Wordlist() As String = {
            "ABOVE", "ABOUT", "ACROSS", "AFTER", "AGAINST", "ALONG", "AMONG", "AROUND", "AT",
            "BEFORE", "BEHIND", "BETWEEN", "BEYOND", "BUT",
            "BY",
            "CONCERNING",
            "DESPITE","DOWN", "DURING",
            "EXCEPT",
            "FOLLOWING",  "FOR", "FROM",
            "IN", "INCLUDING",  "INTO",
            "LIKE",
            "NEAR",
            "OF", "OFF", "ON", "ONTO", "OUT", "OVER",
            "PLUS",
            "SINCE",
            "THAN", "THROUGH", "THROUGHOUT", "TO", "TOWARDS",
            "UNDER", "UNTIL", "UP", "UPON",
            "WITH", "WITHIN", "WITHOUT"
        }

        If Not Arg = "" Then X = Array.IndexOf(Wordlist, Arg.ToUpper) >= 0

        Return X
    End Function

    Public Function IsCommonWordPronoun(Arg As String) As Boolean
        'IsCommonWordPronoun()

        Dim X As Boolean
        ' HE'S and SHE'S are stored with the apostrophe, so IsCommonWord accepts them, while
        ' IsWordPossessive rejects them through its own list.
        Dim Wordlist() As String = {
            "ALL", "ANOTHER", "ANY", "ANYBODY", "ANYONE", "ANYTHING",
            "BOTH",
            "EACH", "EITHER", "ENOUGH", "EVERYBODY", "EVERYONE", "EVERYTHING",
            "FEW",
            "HE", "HE'S", "HER", "HERS", "HERSELF", "HIM", "HIMSELF", "HIS",
            "I", "IT", "ITSELF",
            "MANY", "ME", "MINE", "MORE", "MOST", "MUCH", "MY", "MYSELF",
            "NEITHER", "NOBODY", "NO", "NONE", "NOTHING",
            "OTHER", "OTHERS", "OUR", "OURS", "OURSELVES", "OWN",
            "SEVERAL", "SHE", "SHE'S", "SOME", "SOMEBODY", "SOMEONE", "SOMETHING", "SUCH",
            "THAT", "THEIR", "THEIRS", "THEM", "THEMSELVES", "THERE", "THESE", "THEY", "THIS", "THOSE",
            "US",
            "WE", "WHAT","WHATEVER", "WHEN", "WHICH", "WHICHEVER", "WHO", "WHOEVER", "WHOM", "WHOMEVER", "WHOSE",
            "YOU", "YOUR", "YOURS", "YOURSELF"
        }

        If Not Arg = "" Then X = Array.IndexOf(Wordlist, Arg.ToUpper) >= 0

        Return X
    End Function

    Public Function IsCommonWordVerb(Arg As String) As Boolean
        'IsCommonWordVerb()

        Dim X As Boolean
        ' Negative forms such as CAN'T are stored with the apostrophe, so the lookup only matches
        ' the word spelled exactly that way.
        Dim Wordlist() As String = {
            "AM", "ARE", "AREN'T",
            "BE", "BECAME", "BECOME", "BECOMING", "BEEN",
            "CAN", "CAN'T", "COULD", "COULDN'T",
             "DID", "DIDN'T", "DO", "DOES", "DOESN'T", "DOING", "DONE", "DON'T",
            "GET", "GETS", "GO", "GOES", "GONE", "GOT",
            "HAD", "HADN'T", "HAS", "HASN'T", "HAVE", "HAVEN'T", "HAVING",
            "IS",
            "LET",
            "MAY", "MIGHT",
            "SHALL", "SHOULD", "SHOULDN'T",
            "WAS", "WASN'T", "WENT", "WERE", "WILL", "WON'T", "WOULD", "WOULDN'T"
        }

        If Not Arg = "" Then X = Array.IndexOf(Wordlist, Arg.ToUpper) >= 0

        Return X
    End Function

    Public Function IsCommonWordAdverb(Arg As String) As Boolean
        'IsCommonWordAdverb()

        Dim X As Boolean
        ' ALSO is also a conjunction entry and THERE a pronoun entry, so neither changes the
        ' IsCommonWord result on its own.
        Dim Wordlist() As String = {
            "ALSO",
            "EVERYWHERE",
            "HERE", "HOW",
            "NOW",
            "ONLY",
            "THEN", "THERE",
            "WHERE"
        }

        If Not Arg = "" Then X = Array.IndexOf(Wordlist, Arg.ToUpper) >= 0

        Return X
    End Function

    Public Function IsCommonWordDeity(Arg As String) As Boolean
        'IsCommonWordDeity()

        Dim X As Boolean
        Dim Wordlist() As String = {
            "GOD",
            "LORD",
            "JESUS", "CHRIST"
        }

        If Not Arg = "" Then X = Array.IndexOf(Wordlist, Arg.ToUpper) >= 0

        Return X
    End Function

    Public Function IsWordPossessive(Arg As String) As Boolean
        'IsWordPossessive()

        Dim X As Boolean
        ' Words listed here contain 'S yet are rejected as possessives, so IsWordContraction
        ' classes them as contractions; IT'S gives False here and True there.
        Dim Wordlist() As String = {
            "HE'S", "HERE'S",
            "IT'S",
            "LET'S",
            "SHE'S",
            "THAT'S", "THERE'S",
            "WHAT'S", "WHERE'S"
       }

        ' A word counts as possessive when it contains 'S or S' or ends in an apostrophe and its
        ' upper-case form is not listed; "JAMES'" gives True and "IT'S" gives False. The Contains
        ' tests are case-sensitive and run on Arg as given, while the list lookup uses
        ' Arg.ToUpper. The non-empty guard keeps Substring(Arg.Length - 1) from running on a
        ' zero-length string.
        If Not Arg = "" Then X = ((Arg.Contains("'S") Or Arg.Contains("S'") Or Arg.Substring(Arg.Length - 1) = "'") And Array.IndexOf(Wordlist, Arg.ToUpper) = -1)

        Return X
    End Function

    Public Function IsWordContraction(Arg As String) As Boolean
        'IsWordContraction()

        Dim X As Boolean

        If Not Arg = "" Then
            ' Any apostrophe makes a contraction unless IsWordPossessive claims the word: "DON'T"
            ' has no 'S, no S' and no trailing apostrophe, so it returns True, while "JAMES'"
            ' returns False.
            X = (Arg.Contains("'"c) AndAlso Not IsWordPossessive(Arg))
        End If

        Return X
    End Function

#End Region

#Region "Integers"

    ''' <summary>
    ''' Returns the index of the smallest value, not the value itself, and -1 for Nothing or an
    ''' empty array. The strict comparison keeps the earliest position on ties, so {5, 2, 2, 7}
    ''' gives 1.
    ''' </summary>
    Public Function IntegerSmallestElement(Args() As Integer) As Integer
        'VBGames INTSMLELE.BAS
        'CALLED BY STRBUBBLE STRCHUNK    
        'Find the smallest number from an array of numbers

        Dim N As Integer = -1
        Dim X As Integer = -1

        If Not Args Is Nothing Then

            For I As Integer = 0 To Args.Length - 1
                ' N = -1 means no element has been seen yet, which forces index 0 to be taken
                ' whatever its value; X starting at -1 is only a placeholder.
                If N = -1 Or Args(i) < X Then
                    X = Args(i)
                    N = i
                End If
            Next

        End If

        Return N

    End Function

    ''' <summary>
    ''' Clamps Arg into Low..High by testing Low first and High second, so when Low exceeds High the
    ''' result is always High; Low 1, High 10 and Arg 15 give 10.
    ''' </summary>
    Public Function IntegerRange(Low As Integer, High As Integer, Arg As Integer) As Integer
        'VBGames INTRNGET.BAS
        'CALLED BY VBGAMES
        'Keeps the Variable Arg within the parameters Low >= Arg <= High

        Dim X As Integer = Arg
        If x < Low Then x = Low
        If x > High Then x = High

        Return X
    End Function

    ''' <summary>
    ''' Returns Target as text only when it is strictly greater than Arg, otherwise an empty string;
    ''' Arg 1 with Target 2 gives "2", and with Target 1 gives "".
    ''' </summary>
    Public Function IntegerOnlyPrintIfGreaterThan(Arg As Integer, Target As Integer) As String
        'To be used instead of ",'IIf(x > 1, "", "s")," to allow prints of "", 1, 2, ...

        Dim X As String = String.Empty
        If Target > Arg Then X = Target.ToString

        Return X
    End Function

    ''' <summary>
    ''' Rounds numD to places decimals, sending halves away from zero when UorD is True and
    ''' truncating toward zero when it is False. The sign is removed first and restored at the end,
    ''' so -2.345 rounds the same way as 2.345 and comes back negative.
    ''' </summary>
    Public Function IntegerRoundUD(numD As Decimal, places As Integer, UorD As Boolean) As Decimal
        'Provides UP or DOWN rounding since Math.Round uses "Round-to-even Rounding"

        'UD versus UDB Rounding http: //www.ozgrid.com/forum/showthread.php?threadid=60296
        Dim sign = 1
        If numD < 0 Then
            sign = -1
        End If

        numD = Math.Abs(numD)

        Dim numf As Decimal
        Try
            ' Shifting by one extra place keeps the first dropped digit: for 2.345 with places 2,
            ' shift is 1000 and numf becomes 2345. Adding 5 gives 2350, truncating by ten keeps
            ' 2350, and dividing gives 2.35; without the 5 it becomes 2340 and then 2.34.
            Dim shift As Decimal = Math.Pow(10, (places + 1))
            numf = Math.Truncate(shift * numD)
            If UorD Then
                numf = numf + 5
            End If
            numf = Math.Truncate(numf / 10) * 10
            numf = numf / shift
        Catch ex As Exception
            ' If any step throws, such as an overflow from a large places value, Debugger.Break is
            ' called and the function then returns numf as last assigned, which is 0 if the first
            ' assignment never ran.
            Debugger.Break()
        End Try

        Return numf * sign
    End Function

    ''' <summary>
    ''' Applies the minimum first and the maximum second, so when Min exceeds Max the result is Max;
    ''' this matches IntegerRange with its arguments in a different order.
    ''' </summary>
    Public Function IntegerCheckMinMax(Arg As Integer, Min As Integer, Max As Integer) As Integer
        'Keeps the Variable Arg within the parameters Min >= Arg <= Max

        Dim X As Integer = Arg
        X = IntegerCheckMin(x, Min)
        X = IntegerCheckMax(x, Max)

        Return X
    End Function

    Public Function IntegerCheckMin(Arg As Integer, Min As Integer) As Integer
        'Keeps the Variable Arg within the parameters Arg >= Min

        Dim X As Integer = Arg
        If x < Min Then x = Min

        Return X
    End Function

    Public Function IntegerCheckMax(Arg As Integer, Max As Integer) As Integer
        'Keeps the Variable Arg within the parameters Arg <= Max

        Dim X As Integer = Arg
        If x > Max Then x = Max

        Return X
    End Function

    ''' <summary>
    ''' Starts from Arg(0), so an empty array throws IndexOutOfRangeException and Nothing throws
    ''' NullReferenceException before the loop runs.
    ''' </summary>
    Public Function IntegerGetMax(Arg() As Integer) As Integer
        'string function returns an integer that represents the highest number from an array of integers.
        'VBGAMES - MAXOF.BAS
        'From an array of integer values, get maximum value
        'C:\Program Files (x86)\VBGames\SAMPLE\TRVWCLNT.VBP

        'Does not work with array(integer.maxvalue)
        Dim X As Integer = Arg(0)
        For I As Integer = 0 To Arg.Length - 1
            If Arg(i) > X Then
                X = Arg(i)
            End If
        Next

        Return X
    End Function

    ''' <summary>
    ''' Returns Max + 1 elements, since a VB array declaration gives the upper bound. With the
    ''' default -99 each slot holds its own index, so Max 3 gives {0, 1, 2, 3}; any other
    ''' InitialValue fills every slot with that value, which means -99 itself can never be a fill
    ''' value.
    ''' </summary>
    Public Function IntegerInit(Max As Integer, Optional InitialValue As Integer = -99) As Integer()
        Dim X(Max) As Integer
        For I As Integer = 0 To Max
            If InitialValue = -99 Then
                X(i) = i
            Else
                X(i) = InitialValue
            End If
        Next
        Return X
    End Function

    Public Function IntegerRandom(Max As Integer) As Integer()

        Dim X(Max) As Integer
        For I As Integer = 0 To Max
            ' A Max of -1 makes RandomGet substitute 2,000,000,000, so each of the Max + 1 slots
            ' gets a value from 0 to that bound.
            X(i) = RandomGet(0, -1)
        Next
        Return X

    End Function

    ''' <summary>
    ''' Builds a random ordering of 0 to Max - 1: Used marks the values already taken and
    ''' RandomGetUsed keeps drawing until it hits a free one, so each value appears exactly once.
    ''' Max 0 gives an empty array. Each call gets a fresh Last of -1, so only Used limits the
    ''' draws.
    ''' </summary>
    Public Function IntegerRandomizers(Max As Integer) As Integer()
        Dim X(Max - 1) As Integer
        Dim Used(Max - 1) As Boolean

        For I As Integer = 0 To Max - 1
            X(i) = RandomGetUsed(0, Max - 1, Used)
        Next

        Return X
    End Function

    ''' <summary>
    ''' Appends every ordering of Integers(i) through Integers(n - 1) to Permutations, so a call
    ''' with i = 0 and n = Integers.Length adds n! strings, with repeats when values are equal. An
    ''' array passed ByVal still shares the caller's elements, and each swap is undone after its
    ''' recursive call, so the array ends in its starting order.
    ''' </summary>
    Public Sub IntegerArrayPermutations(File As String, ByVal Integers() As Integer, n As Integer, i As Integer, ByRef Permutations As List(Of String))
        ' 2 Integers : k = 2 : 0 to k -1 0,1
        '1   (ab)
        '2   (ba)
        '2=2!

        '3 Integers : k = 3 : 0 to k-1 0,1,2
        '1   (abc)
        '3      (acb)
        '2      (bac)
        '4         (bca)
        '3         (cab)
        '5            (cba)
        '3! = 2! * 3

        '4 integers
        '1                    (a) bcd
        '5                        (acb) d
        '2                            (acdb)
        '6                        (adb) c
        '3                             (adbc)
        '5                            (ad)cb
        '7                             (adcb)
        '  Last one
        '7                        (ad)bc
        '4                        (abdc)
        '7                        (abd)c
        '8                        (abcd)
        '4! = 3! * 4 * 1

        '5 integers
        '(a) bcde                     1  5  2  6  3  5  7  7  4  7  8  8
        '(a) bced                     1  6  9  2 11  3 11 12 15  9 12 16  18 19 17 13 
        '24 = 4! * 5 or 4! * k using 1 based arrays and permutations.
        '4! = 3! * 4 * 1
        '= 24 * 5

        If i >= n - 1 Then
            ' At the last position the current order is written as two-digit zero-padded numbers
            ' joined by spaces; for {1, 2, 3} the calls add "01 02 03", "01 03 02", "02 01 03",
            ' "02 03 01", "03 02 01", "03 01 02" in that order. Values of 100 or more take three
            ' digits.
            Dim Fields As String() = Array.ConvertAll(Integers, Function(e) e.ToString("00"))
            Permutations.Add(Join(Fields, " "))
        Else
            ' The unswapped order is recorded first; then each later element is swapped into
            ' position i, its orderings recorded, and the swap reversed so the next Z starts from
            ' the same array.
            IntegerArrayPermutations(File, Integers, n, i + 1, Permutations)
            For Z As Integer = i + 1 To n - 1
                Dim Temp As Integer = Integers(i)
                Integers(i) = Integers(Z)
                Integers(Z) = Temp
                IntegerArrayPermutations(File, Integers, n, i + 1, Permutations)
                Temp = Integers(i)
                Integers(i) = Integers(Z)
                Integers(Z) = Temp
            Next
        End If
    End Sub

    Public Function IsOdd(Arg As Integer) As Boolean
        Dim X As Boolean = True
        ' Arg / 2 is floating-point division, so odd numbers leave a .5 that Int removes: for 7,
        ' 3.5 differs from 3 and gives True. Int rounds toward negative infinity, so -3 also
        ' works, comparing -1.5 with -2.
        If Int(Arg / 2) = Arg / 2 Then X = False

        Return X
    End Function

    Public Function IsEven(Arg As Integer) As Boolean
        Dim X As Boolean
        ' Same test as IsOdd with the result reversed; X stays at its default False for odd input.
        If Int(Arg / 2) = Arg / 2 Then X = True

        Return X
    End Function

    ''' <summary>
    ''' Returns Arg as a percentage of Divisor with two decimals and at least two integer digits: 1
    ''' of 8 gives "12.50" and 1 of 40 gives "02.50". A zero or negative Divisor gives "00.00".
    ''' </summary>
    Public Function PercentCalc(Arg As Single, Divisor As Single) As String
        Dim X As Single
        If Divisor > 0 Then
            X = Arg / Divisor * 100
        Else
            X = 0
        End If

        Return X.ToString("#00.00")
    End Function

#End Region

#Region "Strings"

    ''' <summary>
    ''' Sums the character codes from Asc, squares the sum, pads it to eleven digits and returns the
    ''' last Ndigits. For "AB", 65 + 66 = 131, which squares to 17161, formats as "00000017161", and
    ''' with Ndigits 3 returns "161".
    ''' </summary>
    Public Function CheckDigits(Arg As String, Ndigits As Integer) As String
        'QCFMain SSBCHKDG.BAS  SSBCHKDG2.BAS
        'Calculates the last n digits of string arg

        Dim i As Integer
        Dim Checksum As Integer

        For i = 0 To Arg.Length - 1
            Checksum += Asc(Arg.Substring(i, 1))
        Next

        ' The Integer square overflows once the sum passes 46340, and VB raises OverflowException
        ' for that unless integer overflow checks are turned off.
        Checksum *= Checksum

        Dim X As String = Checksum.ToString("00000000000")

        ' The formatted text is eleven characters, so Ndigits from 0 to 11 works; a larger value
        ' makes the Substring start negative and throw.
        Return X.Substring(X.Length - Ndigits)

    End Function

#End Region

#Region "Random"

    ''' <summary>
    ''' Returns a whole number from Min to Max inclusive. Equal bounds return Min without drawing,
    ''' and otherwise a Max of -1 stands for 2,000,000,000.
    ''' </summary>
    Public Function RandomGet(Min As Integer, Max As Integer) As Integer
        'Line no line
        'RandomOneNumberGet RNDNMBR.BAS
        'RandomGet VB6 Randomize; Rnd function
        '                         INT((Bound2 - Bound1 + 1) * RND + Bound1)

        Dim X As Integer

        If Min = Max Then
            X = Min
        Else
            If Max = -1 Then Max = 2000000000
            Randomize()
            ' Rnd returns a value in [0, 1), so for Min 1 and Max 6 the product plus Min lies in
            ' [1, 7) and Int yields 1 through 6. The Randomize call just before reseeds the
            ' generator from the system timer on every draw.
            X = Int(((Max - Min) + 1) * Rnd() + Min)
        End If

        Return X
    End Function

    ''' <summary>
    ''' Draws until it gets a value whose Used slot is False and that differs from Last, then marks
    ''' it and stores it in Last, both ByRef so the caller sees the changes. Used is indexed by the
    ''' drawn value, so Min must be at least 0 and Used must reach index Max; if every value in
    ''' range is used or equal to Last, the loop never exits.
    ''' </summary>
    Public Function RandomGetUsed(Min As Integer, Max As Integer, ByRef Used() As Boolean, Optional ByRef Last As Integer = -1) As Integer
        'RandomOneNumberUsedGet
        'RandomGetUsed RNDNMBR.BAS array of 26 RandomGet

        Dim X As Integer
        Do
            X = RandomGet(Min, Max)
            If Used(X) = False And Not X = Last Then
                Used(X) = True
                Last = X
                Exit Do
            End If
        Loop

        Return X

    End Function

    ''' <summary>
    ''' Same retry loop over a growable list, so there is no index limit and negative ranges work;
    ''' Used.Contains scans the list, so each draw costs more as it grows. At least one value in
    ''' range must still be free.
    ''' </summary>
    Public Function RandomGetUsed(Min As Integer, Max As Integer, ByRef Used As List(Of Integer), Optional ByRef Last As Integer = -1) As Integer
        'RandomOneNumberUsedGet
        'RandomGetUsed RNDNMBR.BAS Dynamic List(Of Integers) 

        Dim X As Integer
        Do
            X = RandomGet(Min, Max)
            If Not Used.Contains(X) And Not X = Last Then
                Used.Add(X)
                Last = X
                Exit Do
            End If
        Loop

        Return X

    End Function

    ''' <summary>
    ''' Returns TargetValue when a draw from 1 to OneChanceInThisMany lands on 1, otherwise
    ''' DefaultValue; 4 gives TargetValue about one time in four, and 1 always gives it.
    ''' </summary>
    Public Function RandomDefaultOrPercentage(DefaultValue As Integer, TargetValue As Integer, OneChanceInThisMany As Integer) As Integer
        'NumberRandomDefaultOrPercentage

        Dim X As Integer = DefaultValue
        If RandomGet(1, OneChanceInThisMany) = 1 Then X = TargetValue

        Return X
    End Function

#End Region

#Region "Numeric literals"

    ''' <summary>
    ''' Appends the English ordinal suffix. Arg Mod 100 catches 11 to 19 first, so 112 becomes
    ''' "112th" rather than "112nd"; otherwise the last digit decides, so 23 gives "23rd" and 101
    ''' gives "101st".
    ''' </summary>
    Public Function NumericToOrdinal(Arg As Integer) As String

        Dim X As String = String.Empty

        Select Case Val(Arg Mod 100)
            Case 11 To 19 : X = "th"
            Case Else
                Select Case Val(Arg.ToString.Substring(Arg.ToString.Length - 1))
                    Case 1 : X = "st"
                    Case 2 : X = "nd"
                    Case 3 : X = "rd"
                    Case Else : X = "th"
                End Select
        End Select

        Return Arg.ToString & X
    End Function

    ''' <summary>
    ''' Spells a whole number in words by taking three digits at a time from the right end of its
    ''' text and adding each non-zero group's scale word. For 1234 the first pass gives "Two Hundred
    ''' Thirty-Four" with the empty suffix and the second adds "One" plus " Thousand " in front,
    ''' giving "One Thousand Two Hundred Thirty-Four". Zero gives an empty string.
    ''' </summary>
    Public Function NumericToEnglish(MyNumber As Double) As String

        'Support Functions
        'NumericToEnglish()
        'NumericToEnglishHundreds(MyNumber)
        'NumericToEnglishTens(MyTens)
        'NumericToEnglishDigit(MyDigit)

        Dim MySuffix As String() = {"", "", " Thousand ", " Million ", " Billion ", " Trillion "}
        Dim StrPlace As String

        Dim StrNumber As String = MyNumber.ToString.Trim
        ' Digits starts at 1 because MySuffix(1) is the empty suffix for the lowest group; index 0
        ' is never used, and the largest scale is Trillion at index 5.
        Dim Digits As Integer = 1
        StrPlace = String.Empty

        Do While StrNumber <> ""
            Dim Hundreds As String = NumericToEnglishHundreds(Right(StrNumber, 3))
            ' All-zero groups return "" and are skipped together with their suffix, so 1000005
            ' gives "One Million Five".
            If Hundreds <> "" Then StrPlace = Hundreds & MySuffix(Digits) & StrPlace
            If StrNumber.Length > 3 Then
                StrNumber = StrNumber.Substring(0, StrNumber.Length - 3)
            Else
                StrNumber = ""
            End If
            Digits += 1
        Loop

        Return StrPlace.Trim

    End Function

    ''' <summary>
    ''' Left-pads the group with zeros, so "5" is handled as "005". A non-zero hundreds digit adds
    ''' "N Hundred "; the last two digits then go to NumericToEnglishTens when the tens digit is
    ''' non-zero, and otherwise only the units digit is spelled, so "205" gives "Two Hundred Five"
    ''' and "015" gives "Fifteen". The final Trim drops trailing spaces left by "Hundred " or a
    ''' round tens word.
    ''' </summary>
    Private Function NumericToEnglishHundreds(MyNumber As String) As String
        Dim X As String = String.Empty

        If Val(MyNumber) > 0 Then
            MyNumber = "000" & MyNumber
            MyNumber = MyNumber.Substring(MyNumber.Length - 3)
            If MyNumber.Substring(0, 1) <> "0" Then X = NumericToEnglishDigit(MyNumber.Substring(0, 1)) & " Hundred "
            If MyNumber.Substring(1, 1) <> "0" Then
                X += NumericToEnglishTens(MyNumber.Substring(1))
            Else
                X += NumericToEnglishDigit(MyNumber.Substring(2))
            End If
        End If

        Return X.Trim
    End Function

    ''' <summary>
    ''' Takes two characters: a leading 1 picks a teen word from the whole value; otherwise the tens
    ''' word is joined to the units word by a hyphen, so "47" gives "Forty-Seven" and "40" gives
    ''' "Forty " with a space that the caller trims.
    ''' </summary>
    Private Function NumericToEnglishTens(MyTens As String) As String

        Dim Result As String = String.Empty
        If Val(MyTens.Substring(0, 1)) = 1 Then
            Select Case Val(MyTens)
                Case 10 : Result = "Ten"
                Case 11 : Result = "Eleven"
                Case 12 : Result = "Twelve"
                Case 13 : Result = "Thirteen"
                Case 14 : Result = "Fourteen"
                Case 15 : Result = "Fifteen"
                Case 16 : Result = "Sixteen"
                Case 17 : Result = "Seventeen"
                Case 18 : Result = "Eighteen"
                Case 19 : Result = "Nineteen"
                Case Else
            End Select
        Else
            Select Case Val(MyTens.Substring(0, 1))
                Case 2 : Result = "Twenty"
                Case 3 : Result = "Thirty"
                Case 4 : Result = "Forty"
                Case 5 : Result = "Fifty"
                Case 6 : Result = "Sixty"
                Case 7 : Result = "Seventy"
                Case 8 : Result = "Eighty"
                Case 9 : Result = "Ninety"
                Case Else
            End Select
            Dim UnitWord As String = NumericToEnglishDigit(MyTens.Substring(MyTens.Length - 1))
            If UnitWord <> "" Then
                Result = Result & "-" & UnitWord
            Else
                Result += " "
            End If
        End If

        Return Result

    End Function

    ''' <summary>
    ''' Zero, and anything Val does not read as 1 to 9, gives an empty string, which is how zero
    ''' digits stay silent in the spelled number.
    ''' </summary>
    Private Function NumericToEnglishDigit(MyDigit As String) As String
        Dim X As String = String.Empty
        Select Case Val(MyDigit)
            Case 1 : X = "One"
            Case 2 : X = "Two"
            Case 3 : X = "Three"
            Case 4 : X = "Four"
            Case 5 : X = "Five"
            Case 6 : X = "Six"
            Case 7 : X = "Seven"
            Case 8 : X = "Eight"
            Case 9 : X = "Nine"
            Case Else : X = ""
        End Select
        Return X
    End Function

#End Region

#Region "Division"

    ''' <summary>
    ''' Divides in floating point, so 7 and 2 give 3.5 rather than an integer quotient, and returns
    ''' 0 instead of raising when Divisor is 0.
    ''' </summary>
    Public Function DivByZero(Arg As Long, Divisor As Long) As Single
        'DIVBYZRO VBGAMES BAS
        'Division by zero protection

        Dim X As Single
        If Divisor = 0 Then
            X = 0
        Else
            X = Arg / Divisor
        End If

        Return X

    End Function

    ''' <summary>
    ''' Same lower clamp as IntegerCheckMin.
    ''' </summary>
    Public Function NotLessThan(Arg As Integer, Min As Integer) As Integer
        'VBGAMES BAS PLAYTrie.FRM PLAYTrie.FRM

        Dim X As Integer = Arg
        If x < Min Then x = Min

        Return X
    End Function

    ''' <summary>
    ''' Same upper clamp as IntegerCheckMax.
    ''' </summary>
    Public Function NotGreaterThan(Arg As Integer, Max As Integer) As Integer
        'VBGAMES BAS PLAYTrie.FRM

        Dim X As Integer = Arg
        If x > Max Then x = Max

        Return X
    End Function
#End Region

#Region "Control Art Arrays"

    ''' <summary>
    ''' Searches Frm and all nested containers for controls with the given Name and returns the
    ''' first; when none exist, the (0) index on the empty result throws IndexOutOfRangeException.
    ''' </summary>
    Public Function ControlFind(Frm As Form, Name As String) As Control
        Return Frm.Controls.Find(Name, True)(0)
    End Function

    ''' <summary>
    ''' Zero and negative sizes are ignored, so the width only changes for a positive value;
    ''' ControlHeight keeps the same rule.
    ''' </summary>
    Public Sub ControlWidth(ByVal Cnt As System.Windows.Forms.Control, ByVal Newwidth As Long)
        'WIDTHSET VBAORFRM BAS

        If Newwidth > 0 Then Cnt.Width = Newwidth
    End Sub

    Public Sub ControlHeight(ByVal Cnt As System.Windows.Forms.Control, ByVal Newheight As Long)
        'HEIGHTSET VBAORFRM.BAS

        If Newheight > 0 Then Cnt.Height = Newheight
    End Sub

    ''' <summary>
    ''' Backspace is let through so the user can still delete; any other key that IsAlpha rejects
    ''' has its KeyChar replaced with the null character.
    ''' </summary>
    Public Sub ControlKeypressAlpha(e As KeyPressEventArgs)
        'ControlKeypressAlpha

        Select Case e.KeyChar
            Case ControlChars.Back
            Case Else
                If Not IsAlpha(e.KeyChar, "") Then e.KeyChar = Nothing
        End Select
    End Sub

    ''' <summary>
    ''' Fills every slot of Cnt, which the caller must size beforehand, with the child named Arg
    ''' plus the slot index, so Arg "Lbl" with three slots fetches Lbl0, Lbl1 and Lbl2. Obj is typed
    ''' Object, so Controls is resolved at run time.
    ''' </summary>
    Public Sub ControlArray(Obj As Object, Arg As String, ByRef Cnt() As Control)
        Dim X As Control
        For I As Integer = 0 To Cnt.GetUpperBound(0)
            X = Obj.Controls(Arg & i.ToString)
            Cnt(i) = X
        Next
    End Sub

    ''' <summary>
    ''' Selects the first item whose text equals Arg exactly; when none matches, X keeps its default
    ''' 0 and the first item is selected. An empty list is left untouched.
    ''' </summary>
    Public Sub CboSelectedIndexFromText(Cbo As ComboBox, Arg As String)
        'GOP

        If Cbo.Items.Count > 0 Then
            Dim X As Integer
            For I As Integer = 0 To Cbo.Items.Count - 1
                If Cbo.Items(i).ToString = Arg Then
                    X = i
                    Exit For
                End If
            Next
            Cbo.SelectedIndex = X
        End If

    End Sub

    ''' <summary>
    ''' Measures the item text wrapped to the combo box width and capped at 200 high, so long
    ''' entries in an owner-drawn, variable-height list get taller rows.
    ''' </summary>
    Public Sub CboMeasureString(Cbo As ComboBox, FontTemp As Font, e As MeasureItemEventArgs)
        'Used in ValdrawP.VB
        'Costs thirty seconds in reloaded book comparison but really helps appearances

        Dim SizeLimit As New SizeF(Cbo.Width, 200)
        Dim TextSize As SizeF = e.Graphics.MeasureString(Cbo.Items(e.Index).ToString, FontTemp, SizeLimit)

        e.ItemHeight = TextSize.Height
        e.ItemWidth = TextSize.Width
    End Sub

    ''' <summary>
    ''' Selected items swap the two colours so they draw inverted. Each item gets a filled
    ''' background, a blue outline, its text and a focus rectangle, and the text is skipped when
    ''' e.Index is -1. Both brushes are disposed at the end.
    ''' </summary>
    Public Sub CboDrawitem(Cbo As ComboBox, FontTemp As Font, Backcolor As Color, Forecolor As Color, e As DrawItemEventArgs)
        'Used by ValdrawP.vb
        'Shows items in popup windows (Selected and > indicator)
        'Uses drawstring

        Dim bBrush As SolidBrush
        Dim fBrush As SolidBrush
        If (e.State And DrawItemState.Selected) Then
            bBrush = New SolidBrush(Forecolor)
            fBrush = New SolidBrush(Backcolor)
        Else
            bBrush = New SolidBrush(Backcolor)
            fBrush = New SolidBrush(Forecolor)
        End If
        e.Graphics.FillRectangle(bBrush, e.Bounds)

        ' Draw the rectangle
        e.Graphics.DrawRectangle(Pens.Blue, e.Bounds)

        Dim rec As New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height)
        If e.Index >= 0 Then e.Graphics.DrawString(Cbo.Items(e.Index).ToString, FontTemp, fBrush, rec)
        e.DrawFocusRectangle()
        bBrush.Dispose()
        fBrush.Dispose()

    End Sub

    ''' <summary>
    ''' Unchecks every item except the one at Selx, which keeps its state, so at most one item stays
    ''' checked; a Selx outside the list unchecks them all.
    ''' </summary>
    Public Sub ClbCheckbox(ByRef e As System.Windows.Forms.ItemCheckEventArgs, ByVal Clb As CheckedListBox, ByVal Selx As Integer)
        'CHECKBOX       VBAORFRM.BAS     CheckedListBoxCheck

        For X As Integer = 0 To Clb.Items.Count - 1
            If Not X = Selx Then Clb.SetItemChecked(X, False)
        Next

    End Sub

#End Region

#Region "Button Art"
    ''' <summary>
    ''' Styles every control on Frm whose exact run-time type is ButtonEx, since
    ''' FindControlRecursive compares types exactly and so skips subclasses. Each gets the shared
    ''' 16x16 image list and a flat one-pixel black border, and then the enabled or disabled colours
    ''' from ButtonExColors.
    ''' </summary>
    Public Sub ButtonExInit(Frm As Form)
        'Present the RCButton or ButtonEx properly of the two to
        '(1) ImageList ButtonEx and
        '(2) Colors FlatStyle ButtonExColors

        For Each Btn As Button In FindControlRecursive(New List(Of Control), Frm, GetType(ButtonEx))
            With Btn
                .ImageList = FrmBitmaps.Iml16x16
                .FlatStyle = FlatStyle.Flat
                .FlatAppearance.BorderSize = 1
                .FlatAppearance.BorderColor = Color.Black
                ButtonExColors(CType(Btn, ButtonEx))

            End With
        Next

    End Sub

    ''' <summary>
    ''' Enabled buttons get a blue background, white text and a lighter hover colour, and a "_Black"
    ''' image key is switched to its "_White" counterpart; disabled buttons go grey and switch back
    ''' to "_Black". Keys with neither suffix are left alone, the disabled branch leaves the hover
    ''' colour as it was, and each new key passes through ImageListGetKey before being set.
    ''' </summary>
    Public Sub ButtonExColors(ByRef ButEx As ButtonEx)
        'Display art and background fore colors. Duplicate of procedure ButtonEx_EnabledChanged

        With ButEx
            If .Enabled Then
                .BackColor = Color.SteelBlue
                .ForeColor = Color.White
                .FlatAppearance.MouseOverBackColor = Color.CornflowerBlue
                If .ImageKey.Contains("_Black") Then
                    Dim X As String = .ImageKey.Replace("_Black", "_White")
                    .ImageKey = ImageListGetKey(FrmBitmaps.Iml16x16, X)
                End If
            Else
                .BackColor = Color.LightGray
                .ForeColor = Color.DarkGray
                If .ImageKey.Contains("_White") Then
                    Dim X As String = .ImageKey.Replace("_White", "_Black")
                    .ImageKey = ImageListGetKey(FrmBitmaps.Iml16x16, X)
                End If
            End If
        End With
    End Sub

#End Region

#Region "Controls"

    ''' <summary>
    ''' Walks the tree depth first, adding a control before its children and only when its type is
    ''' exactly ctrlType. The same list is filled and returned, so callers pass a new one; a Nothing
    ''' parent returns it unchanged.
    ''' </summary>
    Public Function FindControlRecursive(list As List(Of Control), parent As Control, ctrlType As Type) As List(Of Control)
        If parent Is Nothing Then Return list
        If parent.GetType() Is ctrlType Then list.Add(parent)
        For Each child As Control In parent.Controls
            FindControlRecursive(list, child, ctrlType)
        Next
        Return list
    End Function

#End Region

#Region "About Information"

    ''' <summary>
    ''' Sets the about label and link text from the global OrgCodex: two pairs of codes each share
    ''' one name and address, and every other code falls back to a default pair.
    ''' </summary>
    Public Sub UpdateAboutInfo(LabAbout As Label, LnkWeb As LinkLabel)
        Select Case OrgCodex
            Case EnumOrgcodex.BAE, EnumOrgcodex.BQB
                LabAbout.Text = "Scripture League"
                LnkWeb.Text = "www.ScriptureLeague.example"
            Case EnumOrgcodex.CLW, EnumOrgcodex.CLP
                LabAbout.Text = "VerseMasters"
                LnkWeb.Text = "www.VerseMasters.example"
            Case Else
                LabAbout.Text = "Trivia Workshop"
                LnkWeb.Text = "www.TriviaWorkshop.example"
        End Select
    End Sub

#End Region


End Module
