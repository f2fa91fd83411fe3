' Declares shared enumerations and plain data structures for ModCommon, with no behaviour of their
' own. Most enums number their members implicitly from zero in declaration order. Inserting or
' reordering a member therefore shifts the integer of every later member and of any value already
' stored as a number. EnumOrgcodex instead fixes each value explicitly and leaves gaps. The
' structures are value types whose String and List fields stay Nothing until assigned.
Option Strict On
Option Explicit On
Option Infer On

Partial Module ModCommon

    'progid
    Public Enum EnumProgId
        ''' <summary>
        ''' Implicit numbering makes Pririlor 0 and Georg 18, so new members go at the end to keep
        ''' existing numbers.
        ''' </summary>
        Pririlor
        CoachPro
        QuizPro
        StudyPro
        ReferencePro
        PowerPlay
        QuestionPro
        QuestionWriter
        QuestionIndex
        TestWriter
        ScoreMaster
        ScoreMasterStats
        ScoreMasterStatsLive
        ScoreMasterStatsResults
        UpdateManager
        UpdateManagerFixer
        BibleBowlDemo
        Admin
        Georg
    End Enum

    ''' <summary>
    ''' None is 0, the default of an unassigned EnumSortOrder variable, so an uninitialised sort
    ''' choice reads as None.
    ''' </summary>
    Public Enum EnumSortOrder
        None
        Key
        Chrono
        ChronoLow
        ChronoHigh
        Alpha
        Answer
        Kind
        SetNbr
        Random
        Number
        Value
        Length
        Sort
        Block
        VerseNbr
        WordxKey
        Used
        BatchUsed
        Alt
        WlenRandom
        ShortestToLongest
        LongestToShortest
        Listid
        QuizProScoreByHigh
        QuizProScoreByWho
    End Enum

    Public Enum EnumUserIs
        OrdinaryPerson
        OfficialWriter
        Belvabex
        Talsalio
        MomOrDad
    End Enum

    Public Enum EnumOrgcodex
        ''' <summary>
        ''' Numbers fall in ranges with gaps (1-2, 11-15, 21-23, 30-36, 40, 91, 99, 101-134); a new
        ''' member needs an unused number, since a duplicate would give two names one value.
        ''' </summary>
        [BBT] = 1 'BBT
        [BBB] = 2 'BBB
        [AG] = 11 'Award Group
        [PH] = 13
        [UPCSR] = 14
        [UPCJR] = 15
        [AACS] = 21
        [MACSA] = 22
        [OVBQ] = 23
        [FM] = 30 'Fair Matching
        [BQF] = 31
        [MLQ] = 32
        [CMA] = 33
        [NAZ] = 34
        [SA] = 35
        [WBB] = 36
        [JBQ] = 40 'To solve ScoreMaster older file problem 20190201
        [GO] = 91
        [ZZ] = 99 'Made Up
        [BAE] = 101
        [BQB] = 102
        [CLP] = 103
        [CLW] = 104
        [IVLF] = 105
        [LCMS] = 106
        [NSBA] = 107
        [Selvetra] = 108
        [Selvetra_Old] = 109
        [SM] = 110
        [SY] = 111
        [VB] = 112
        [WELS] = 113
        [BBC] = 114
        [BBX] = 115
        [BQBH] = 116
        [BQT] = 117
        [CMX] = 118
        [DB] = 119
        [ELROREN] = 120
        [FENVAZO] = 121
        [GF] = 122
        [GM] = 123
        [GRHB] = 124
        [JBQX] = 125
        [MILEDEX] = 126
        [NYI] = 127
        [NYIX] = 128
        [QuizBowl] = 129
        [SOLVEDEX] = 130
        [SYSAFEN] = 131
        [TORTARIA] = 132
        [Tournament] = 133
        [ZALDANIA] = 134
    End Enum

    Public Enum EnumVerbiage
        MemoryVerse
        BlockMonth
        RoundSetQuiz
        RoundSetQuizAbbrev
        RoundSetQuizPlural
    End Enum

    ''' <summary>
    ''' To facilitate a parse algorithm that looks "soft" then "hard" within a restricted ordinance of words.
    ''' </summary>
    Public Structure StructParse
        Dim Full As String
        Dim Word As String
        Dim Bef As String 'preceeding words
        Dim Aft As String 'symbol (any not letter) and/or word trailing
        Dim Posi As Integer
        Dim PosiRaw As Integer
        Dim WordxKey As Integer
        Dim Common As Boolean
        Dim Width As Single
        Dim Hot As Boolean
    End Structure

    ''' <summary>
    ''' For JSON
    ''' </summary>
    Public Structure StructJsonRecord
        ''' <summary>
        ''' A List of pairs rather than a dictionary keeps field order and allows repeated keys; it
        ''' is Nothing until a caller creates it.
        ''' </summary>
        Dim Fields As List(Of KeyValuePair(Of String, String))
    End Structure

    ''' <summary>
    ''' For JSON
    ''' </summary>
    Public Structure StructJsonTable
        Dim Name As String
        ''' <summary>
        ''' Nothing in a new StructJsonTable, so it must be created before records are added.
        ''' </summary>
        Dim Records As List(Of StructJsonRecord)
    End Structure

    ''' <summary>
    ''' For JSON parsing xml converted from excel
    ''' </summary>
    Public Structure StructXmlNode
        Dim Tag As String
        Dim Value As String
    End Structure

End Module
