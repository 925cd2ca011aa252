Partial Public Class Bibbia
    Inherits Winlucy.GUI.WinlucyForm


    ''' <summary>
    ''' Rebuilds every navigation list from scratch: the testaments, their groups, the books in each
    ''' group and each book's chapter texts. Each list is created on the first call and cleared on
    ''' later calls, so running this again refills the same instances instead of appending a second
    ''' copy of every entry. Within each list, position is the order of the Add calls, so inserting
    ''' or moving a block shifts the index of everything after it.
    ''' </summary>
    Private Sub InitBooks()

        ' On the first call the field is still Nothing and needs an instance. On later calls Clear
        ' keeps the same object, so anything already holding a reference to it sees the rebuilt
        ' contents rather than a stale list.
        If sTestamenti Is Nothing Then
            ' The New branch runs only while the field is still Nothing. Once this method has
            ' finished a first time, every list it assigns holds an instance, so every later call
            ' takes the Clear branch in each block.
            sTestamenti = New ArrayList
        Else
            ' ArrayList.Clear sets Count back to 0 but keeps the capacity the list has already
            ' grown to. The two testament names added during the refill therefore go into the
            ' existing storage rather than a new one.
            sTestamenti.Clear()
        End If
        ' Index 0 of the testament list. "Nuovo Testamento" is appended further down, after every
        ' Old Testament list has been filled, so it ends up at index 1.
        sTestamenti.Add("Antico Testamento")
        ' Group names for the Old Testament. Their order below is Pentateuco 0, Libri Storici 1,
        ' Libri Poetici 2, Libri Profetici 3.
        If sLibriAnticoTestamento Is Nothing Then
            ' Created on the first call only. Its four group names are added far apart, each just
            ' before the book list of its group, so this list is complete only after the Libri
            ' Profetici name has gone in.
            sLibriAnticoTestamento = New ArrayList
        Else
            ' The Clear matters here because this list's Add calls are spread across the whole Old
            ' Testament section. Without it a second call would leave eight names, with a second
            ' "Pentateuco" at index 4 after the first "Libri Profetici".
            sLibriAnticoTestamento.Clear()
        End If


        ' The group name goes in before its book list is built. The order of names in a parent
        ' list matches the order in which the child blocks appear below.
        sLibriAnticoTestamento.Add("Pentateuco")

        ' Book names of the Pentateuco group. Five books in this order: Genesi 0, Esodo 1,
        ' Levitico 2, Numeri 3, Deuteronomio 4.
        If sLibriAnticoTestamentoPentateuco Is Nothing Then

            ' Created on the first call only. The five book names are interleaved with the chapter
            ' blocks, so Count climbs from 0 to 5 as the Pentateuco section runs and reaches 5
            ' only after "Deuteronomio".
            sLibriAnticoTestamentoPentateuco = New ArrayList

        Else
            ' Without this Clear, a second call would append "Genesi" again at index 5, and Count
            ' would reach 10. The chapter lists would still hold one copy each, so name positions
            ' and chapter lists would no longer line up one to one.
            sLibriAnticoTestamentoPentateuco.Clear()
        End If

        ' Index 0 in the Pentateuco list. Its chapter texts go into the Genesi list right below.
        sLibriAnticoTestamentoPentateuco.Add("Genesi")

        ' The Genesi chapter list follows the same create-or-clear rule as every other list here.
        ' Skipping the Clear would double its entries on a second call.
        If sLibriAnticoTestamentoPentateucoGenesi Is Nothing Then

            ' Each chapter list in this method holds only values read from My.Resources and never
            ' a display name, which sets this level apart from the name lists above it.
            sLibriAnticoTestamentoPentateucoGenesi = New ArrayList
        Else
            ' Clearing here keeps Count equal to the number of Add calls below, 49 for this list,
            ' however many times the method has already run.
            sLibriAnticoTestamentoPentateucoGenesi.Clear()
        End If

        ' The chapter list is zero-based and filled in chapter order, so chapter n sits at index n
        ' - 1. The resource names run in one ascending sequence, and each book picks up where the
        ' previous one stopped.
        sLibriAnticoTestamentoPentateucoGenesi.Add(My.Resources._0002)
        ' Index 1, chapter 2. Throughout this list index i holds resource _0002 + i, so chapter n
        ' is _0002 + (n - 1).
        sLibriAnticoTestamentoPentateucoGenesi.Add(My.Resources._0003)
        sLibriAnticoTestamentoPentateucoGenesi.Add(My.Resources._0004)
        sLibriAnticoTestamentoPentateucoGenesi.Add(My.Resources._0005)
        sLibriAnticoTestamentoPentateucoGenesi.Add(My.Resources._0006)
        sLibriAnticoTestamentoPentateucoGenesi.Add(My.Resources._0007)
        sLibriAnticoTestamentoPentateucoGenesi.Add(My.Resources._0008)
        sLibriAnticoTestamentoPentateucoGenesi.Add(My.Resources._0009)
        sLibriAnticoTestamentoPentateucoGenesi.Add(My.Resources._0010)
        sLibriAnticoTestamentoPentateucoGenesi.Add(My.Resources._0011)
        ' Index 10, chapter 11. Working back, 12 - 2 = 10 confirms the offset rule for this list.
        sLibriAnticoTestamentoPentateucoGenesi.Add(My.Resources._0012)
        sLibriAnticoTestamentoPentateucoGenesi.Add(My.Resources._0013)
        sLibriAnticoTestamentoPentateucoGenesi.Add(My.Resources._0014)
        sLibriAnticoTestamentoPentateucoGenesi.Add(My.Resources._0015)
        sLibriAnticoTestamentoPentateucoGenesi.Add(My.Resources._0016)
        sLibriAnticoTestamentoPentateucoGenesi.Add(My.Resources._0017)
        sLibriAnticoTestamentoPentateucoGenesi.Add(My.Resources._0018)
        sLibriAnticoTestamentoPentateucoGenesi.Add(My.Resources._0019)
        sLibriAnticoTestamentoPentateucoGenesi.Add(My.Resources._0020)
        sLibriAnticoTestamentoPentateucoGenesi.Add(My.Resources._0021)
        ' _0022 sits at index 20, which is chapter 21. Swapping this line with a neighbour would
        ' swap the chapters the two texts answer to.
        sLibriAnticoTestamentoPentateucoGenesi.Add(My.Resources._0022)
        sLibriAnticoTestamentoPentateucoGenesi.Add(My.Resources._0023)
        sLibriAnticoTestamentoPentateucoGenesi.Add(My.Resources._0024)
        sLibriAnticoTestamentoPentateucoGenesi.Add(My.Resources._0025)
        sLibriAnticoTestamentoPentateucoGenesi.Add(My.Resources._0026)
        sLibriAnticoTestamentoPentateucoGenesi.Add(My.Resources._0027)
        sLibriAnticoTestamentoPentateucoGenesi.Add(My.Resources._0028)
        sLibriAnticoTestamentoPentateucoGenesi.Add(My.Resources._0029)
        sLibriAnticoTestamentoPentateucoGenesi.Add(My.Resources._0030)
        sLibriAnticoTestamentoPentateucoGenesi.Add(My.Resources._0031)
        ' Index 30, chapter 31. Removing any earlier Add would move this text to index 29 and
        ' renumber every chapter after it.
        sLibriAnticoTestamentoPentateucoGenesi.Add(My.Resources._0032)
        sLibriAnticoTestamentoPentateucoGenesi.Add(My.Resources._0033)
        sLibriAnticoTestamentoPentateucoGenesi.Add(My.Resources._0034)
        sLibriAnticoTestamentoPentateucoGenesi.Add(My.Resources._0035)
        sLibriAnticoTestamentoPentateucoGenesi.Add(My.Resources._0036)
        sLibriAnticoTestamentoPentateucoGenesi.Add(My.Resources._0037)
        sLibriAnticoTestamentoPentateucoGenesi.Add(My.Resources._0038)
        sLibriAnticoTestamentoPentateucoGenesi.Add(My.Resources._0039)
        sLibriAnticoTestamentoPentateucoGenesi.Add(My.Resources._0040)
        sLibriAnticoTestamentoPentateucoGenesi.Add(My.Resources._0041)
        ' Index 40, chapter 41, using the same rule: 42 - 2 = 40.
        sLibriAnticoTestamentoPentateucoGenesi.Add(My.Resources._0042)
        sLibriAnticoTestamentoPentateucoGenesi.Add(My.Resources._0043)
        sLibriAnticoTestamentoPentateucoGenesi.Add(My.Resources._0044)
        sLibriAnticoTestamentoPentateucoGenesi.Add(My.Resources._0045)
        sLibriAnticoTestamentoPentateucoGenesi.Add(My.Resources._0046)
        sLibriAnticoTestamentoPentateucoGenesi.Add(My.Resources._0047)
        sLibriAnticoTestamentoPentateucoGenesi.Add(My.Resources._0048)
        sLibriAnticoTestamentoPentateucoGenesi.Add(My.Resources._0049)
        ' The last Add of this list, at index 48, which brings Count to 49. The next resource in
        ' the sequence, _0051, opens the Esodo list instead of continuing this one.
        sLibriAnticoTestamentoPentateucoGenesi.Add(My.Resources._0050)


        ' Index 1 in the Pentateuco list.
        sLibriAnticoTestamentoPentateuco.Add("Esodo")

        ' The test checks only whether the field holds an instance. A list that exists but is
        ' empty still goes to Clear, which then has nothing to remove.
        If sLibriAnticoTestamentoPentateucoEsodo Is Nothing Then

            sLibriAnticoTestamentoPentateucoEsodo = New ArrayList

        Else
            sLibriAnticoTestamentoPentateucoEsodo.Clear()
        End If

        ' 40 entries, _0051 through _0090. Chapter n is at index n - 1, which is resource _0051 +
        ' (n - 1); for example, chapter 20 is index 19, _0070.
        sLibriAnticoTestamentoPentateucoEsodo.Add(My.Resources._0051)
        ' Index 1, chapter 2. The offset from _0051 always equals the index in this list.
        sLibriAnticoTestamentoPentateucoEsodo.Add(My.Resources._0052)
        sLibriAnticoTestamentoPentateucoEsodo.Add(My.Resources._0053)
        sLibriAnticoTestamentoPentateucoEsodo.Add(My.Resources._0054)
        sLibriAnticoTestamentoPentateucoEsodo.Add(My.Resources._0055)
        sLibriAnticoTestamentoPentateucoEsodo.Add(My.Resources._0056)
        sLibriAnticoTestamentoPentateucoEsodo.Add(My.Resources._0057)
        sLibriAnticoTestamentoPentateucoEsodo.Add(My.Resources._0058)
        sLibriAnticoTestamentoPentateucoEsodo.Add(My.Resources._0059)
        sLibriAnticoTestamentoPentateucoEsodo.Add(My.Resources._0060)
        ' _0061 is index 10, chapter 11: 61 - 51 = 10.
        sLibriAnticoTestamentoPentateucoEsodo.Add(My.Resources._0061)
        sLibriAnticoTestamentoPentateucoEsodo.Add(My.Resources._0062)
        sLibriAnticoTestamentoPentateucoEsodo.Add(My.Resources._0063)
        sLibriAnticoTestamentoPentateucoEsodo.Add(My.Resources._0064)
        sLibriAnticoTestamentoPentateucoEsodo.Add(My.Resources._0065)
        sLibriAnticoTestamentoPentateucoEsodo.Add(My.Resources._0066)
        sLibriAnticoTestamentoPentateucoEsodo.Add(My.Resources._0067)
        sLibriAnticoTestamentoPentateucoEsodo.Add(My.Resources._0068)
        sLibriAnticoTestamentoPentateucoEsodo.Add(My.Resources._0069)
        ' _0070 lands at index 19. Every line above this one must stay in place for that to hold.
        sLibriAnticoTestamentoPentateucoEsodo.Add(My.Resources._0070)
        sLibriAnticoTestamentoPentateucoEsodo.Add(My.Resources._0071)
        sLibriAnticoTestamentoPentateucoEsodo.Add(My.Resources._0072)
        sLibriAnticoTestamentoPentateucoEsodo.Add(My.Resources._0073)
        sLibriAnticoTestamentoPentateucoEsodo.Add(My.Resources._0074)
        sLibriAnticoTestamentoPentateucoEsodo.Add(My.Resources._0075)
        sLibriAnticoTestamentoPentateucoEsodo.Add(My.Resources._0076)
        sLibriAnticoTestamentoPentateucoEsodo.Add(My.Resources._0077)
        sLibriAnticoTestamentoPentateucoEsodo.Add(My.Resources._0078)
        sLibriAnticoTestamentoPentateucoEsodo.Add(My.Resources._0079)
        ' Index 29, chapter 30.
        sLibriAnticoTestamentoPentateucoEsodo.Add(My.Resources._0080)
        sLibriAnticoTestamentoPentateucoEsodo.Add(My.Resources._0081)
        sLibriAnticoTestamentoPentateucoEsodo.Add(My.Resources._0082)
        sLibriAnticoTestamentoPentateucoEsodo.Add(My.Resources._0083)
        sLibriAnticoTestamentoPentateucoEsodo.Add(My.Resources._0084)
        sLibriAnticoTestamentoPentateucoEsodo.Add(My.Resources._0085)
        sLibriAnticoTestamentoPentateucoEsodo.Add(My.Resources._0086)
        sLibriAnticoTestamentoPentateucoEsodo.Add(My.Resources._0087)
        sLibriAnticoTestamentoPentateucoEsodo.Add(My.Resources._0088)
        sLibriAnticoTestamentoPentateucoEsodo.Add(My.Resources._0089)
        ' Last Add of this list, index 39. Count is 40 after this line, so 39 is the highest valid
        ' index.
        sLibriAnticoTestamentoPentateucoEsodo.Add(My.Resources._0090)

        ' Index 2 in the Pentateuco list.
        sLibriAnticoTestamentoPentateuco.Add("Levitico")

        ' The Levitico chapter list is a field of its own, separate from the Pentateuco name list.
        ' The name "Levitico" and this list are linked only by both being at position 2 in their
        ' own order.
        If sLibriAnticoTestamentoPentateucoLevitico Is Nothing Then

            sLibriAnticoTestamentoPentateucoLevitico = New ArrayList

        Else
            sLibriAnticoTestamentoPentateucoLevitico.Clear()
        End If

        ' 27 entries, _0091 through _0117. Index 0 is _0091 and index 26 is _0117.
        sLibriAnticoTestamentoPentateucoLevitico.Add(My.Resources._0091)
        ' Index 1, chapter 2. Index i holds _0091 + i here.
        sLibriAnticoTestamentoPentateucoLevitico.Add(My.Resources._0092)
        sLibriAnticoTestamentoPentateucoLevitico.Add(My.Resources._0093)
        sLibriAnticoTestamentoPentateucoLevitico.Add(My.Resources._0094)
        sLibriAnticoTestamentoPentateucoLevitico.Add(My.Resources._0095)
        sLibriAnticoTestamentoPentateucoLevitico.Add(My.Resources._0096)
        sLibriAnticoTestamentoPentateucoLevitico.Add(My.Resources._0097)
        sLibriAnticoTestamentoPentateucoLevitico.Add(My.Resources._0098)
        sLibriAnticoTestamentoPentateucoLevitico.Add(My.Resources._0099)
        sLibriAnticoTestamentoPentateucoLevitico.Add(My.Resources._0100)
        sLibriAnticoTestamentoPentateucoLevitico.Add(My.Resources._0101)
        sLibriAnticoTestamentoPentateucoLevitico.Add(My.Resources._0102)
        sLibriAnticoTestamentoPentateucoLevitico.Add(My.Resources._0103)
        ' _0104 is index 13, chapter 14: 104 - 91 = 13.
        sLibriAnticoTestamentoPentateucoLevitico.Add(My.Resources._0104)
        sLibriAnticoTestamentoPentateucoLevitico.Add(My.Resources._0105)
        sLibriAnticoTestamentoPentateucoLevitico.Add(My.Resources._0106)
        sLibriAnticoTestamentoPentateucoLevitico.Add(My.Resources._0107)
        sLibriAnticoTestamentoPentateucoLevitico.Add(My.Resources._0108)
        sLibriAnticoTestamentoPentateucoLevitico.Add(My.Resources._0109)
        sLibriAnticoTestamentoPentateucoLevitico.Add(My.Resources._0110)
        sLibriAnticoTestamentoPentateucoLevitico.Add(My.Resources._0111)
        sLibriAnticoTestamentoPentateucoLevitico.Add(My.Resources._0112)
        sLibriAnticoTestamentoPentateucoLevitico.Add(My.Resources._0113)
        sLibriAnticoTestamentoPentateucoLevitico.Add(My.Resources._0114)
        sLibriAnticoTestamentoPentateucoLevitico.Add(My.Resources._0115)
        sLibriAnticoTestamentoPentateucoLevitico.Add(My.Resources._0116)
        ' Count becomes 27, and the next resource, _0118, starts the Numeri list.
        sLibriAnticoTestamentoPentateucoLevitico.Add(My.Resources._0117)

        ' Index 3 in the Pentateuco list.
        sLibriAnticoTestamentoPentateuco.Add("Numeri")

        ' Create on the first call, clear on later ones. After this If the field is never Nothing
        ' and the list is empty.
        If sLibriAnticoTestamentoPentateucoNumeri Is Nothing Then

            sLibriAnticoTestamentoPentateucoNumeri = New ArrayList

        Else
            sLibriAnticoTestamentoPentateucoNumeri.Clear()
        End If

        ' 36 entries, _0118 through _0153. Chapter 10 is index 9, _0127.
        sLibriAnticoTestamentoPentateucoNumeri.Add(My.Resources._0118)
        ' Index 1, chapter 2. The rule is _0118 + i for index i.
        sLibriAnticoTestamentoPentateucoNumeri.Add(My.Resources._0119)
        sLibriAnticoTestamentoPentateucoNumeri.Add(My.Resources._0120)
        sLibriAnticoTestamentoPentateucoNumeri.Add(My.Resources._0121)
        sLibriAnticoTestamentoPentateucoNumeri.Add(My.Resources._0122)
        sLibriAnticoTestamentoPentateucoNumeri.Add(My.Resources._0123)
        sLibriAnticoTestamentoPentateucoNumeri.Add(My.Resources._0124)
        sLibriAnticoTestamentoPentateucoNumeri.Add(My.Resources._0125)
        sLibriAnticoTestamentoPentateucoNumeri.Add(My.Resources._0126)
        sLibriAnticoTestamentoPentateucoNumeri.Add(My.Resources._0127)
        sLibriAnticoTestamentoPentateucoNumeri.Add(My.Resources._0128)
        sLibriAnticoTestamentoPentateucoNumeri.Add(My.Resources._0129)
        sLibriAnticoTestamentoPentateucoNumeri.Add(My.Resources._0130)
        sLibriAnticoTestamentoPentateucoNumeri.Add(My.Resources._0131)
        sLibriAnticoTestamentoPentateucoNumeri.Add(My.Resources._0132)
        sLibriAnticoTestamentoPentateucoNumeri.Add(My.Resources._0133)
        sLibriAnticoTestamentoPentateucoNumeri.Add(My.Resources._0134)
        sLibriAnticoTestamentoPentateucoNumeri.Add(My.Resources._0135)
        sLibriAnticoTestamentoPentateucoNumeri.Add(My.Resources._0136)
        ' _0137 is index 19, chapter 20.
        sLibriAnticoTestamentoPentateucoNumeri.Add(My.Resources._0137)
        sLibriAnticoTestamentoPentateucoNumeri.Add(My.Resources._0138)
        sLibriAnticoTestamentoPentateucoNumeri.Add(My.Resources._0139)
        sLibriAnticoTestamentoPentateucoNumeri.Add(My.Resources._0140)
        sLibriAnticoTestamentoPentateucoNumeri.Add(My.Resources._0141)
        sLibriAnticoTestamentoPentateucoNumeri.Add(My.Resources._0142)
        sLibriAnticoTestamentoPentateucoNumeri.Add(My.Resources._0143)
        sLibriAnticoTestamentoPentateucoNumeri.Add(My.Resources._0144)
        sLibriAnticoTestamentoPentateucoNumeri.Add(My.Resources._0145)
        sLibriAnticoTestamentoPentateucoNumeri.Add(My.Resources._0146)
        sLibriAnticoTestamentoPentateucoNumeri.Add(My.Resources._0147)
        sLibriAnticoTestamentoPentateucoNumeri.Add(My.Resources._0148)
        sLibriAnticoTestamentoPentateucoNumeri.Add(My.Resources._0149)
        sLibriAnticoTestamentoPentateucoNumeri.Add(My.Resources._0150)
        sLibriAnticoTestamentoPentateucoNumeri.Add(My.Resources._0151)
        sLibriAnticoTestamentoPentateucoNumeri.Add(My.Resources._0152)
        ' Index 35, the last of this list, so Count is 36.
        sLibriAnticoTestamentoPentateucoNumeri.Add(My.Resources._0153)

        ' Index 4, the last book of the Pentateuco group.
        sLibriAnticoTestamentoPentateuco.Add("Deuteronomio")

        ' Same create-or-clear step. This is the fifth and last chapter list under the Pentateuco
        ' group.
        If sLibriAnticoTestamentoPentateucoDeuteronomio Is Nothing Then

            sLibriAnticoTestamentoPentateucoDeuteronomio = New ArrayList

        Else
            sLibriAnticoTestamentoPentateucoDeuteronomio.Clear()
        End If

        ' 34 entries, _0154 through _0187, continuing the numbering straight on from the previous
        ' book.
        sLibriAnticoTestamentoPentateucoDeuteronomio.Add(My.Resources._0154)
        ' Index 1, chapter 2, so index i holds _0154 + i.
        sLibriAnticoTestamentoPentateucoDeuteronomio.Add(My.Resources._0155)
        sLibriAnticoTestamentoPentateucoDeuteronomio.Add(My.Resources._0156)
        sLibriAnticoTestamentoPentateucoDeuteronomio.Add(My.Resources._0157)
        sLibriAnticoTestamentoPentateucoDeuteronomio.Add(My.Resources._0158)
        sLibriAnticoTestamentoPentateucoDeuteronomio.Add(My.Resources._0159)
        sLibriAnticoTestamentoPentateucoDeuteronomio.Add(My.Resources._0160)
        sLibriAnticoTestamentoPentateucoDeuteronomio.Add(My.Resources._0161)
        sLibriAnticoTestamentoPentateucoDeuteronomio.Add(My.Resources._0162)
        sLibriAnticoTestamentoPentateucoDeuteronomio.Add(My.Resources._0163)
        sLibriAnticoTestamentoPentateucoDeuteronomio.Add(My.Resources._0164)
        sLibriAnticoTestamentoPentateucoDeuteronomio.Add(My.Resources._0165)
        sLibriAnticoTestamentoPentateucoDeuteronomio.Add(My.Resources._0166)
        sLibriAnticoTestamentoPentateucoDeuteronomio.Add(My.Resources._0167)
        ' _0168 is index 14, chapter 15: 168 - 154 = 14.
        sLibriAnticoTestamentoPentateucoDeuteronomio.Add(My.Resources._0168)
        sLibriAnticoTestamentoPentateucoDeuteronomio.Add(My.Resources._0169)
        sLibriAnticoTestamentoPentateucoDeuteronomio.Add(My.Resources._0170)
        sLibriAnticoTestamentoPentateucoDeuteronomio.Add(My.Resources._0171)
        sLibriAnticoTestamentoPentateucoDeuteronomio.Add(My.Resources._0172)
        sLibriAnticoTestamentoPentateucoDeuteronomio.Add(My.Resources._0173)
        sLibriAnticoTestamentoPentateucoDeuteronomio.Add(My.Resources._0174)
        sLibriAnticoTestamentoPentateucoDeuteronomio.Add(My.Resources._0175)
        sLibriAnticoTestamentoPentateucoDeuteronomio.Add(My.Resources._0176)
        sLibriAnticoTestamentoPentateucoDeuteronomio.Add(My.Resources._0177)
        sLibriAnticoTestamentoPentateucoDeuteronomio.Add(My.Resources._0178)
        sLibriAnticoTestamentoPentateucoDeuteronomio.Add(My.Resources._0179)
        sLibriAnticoTestamentoPentateucoDeuteronomio.Add(My.Resources._0180)
        sLibriAnticoTestamentoPentateucoDeuteronomio.Add(My.Resources._0181)
        sLibriAnticoTestamentoPentateucoDeuteronomio.Add(My.Resources._0182)
        sLibriAnticoTestamentoPentateucoDeuteronomio.Add(My.Resources._0183)
        sLibriAnticoTestamentoPentateucoDeuteronomio.Add(My.Resources._0184)
        sLibriAnticoTestamentoPentateucoDeuteronomio.Add(My.Resources._0185)
        sLibriAnticoTestamentoPentateucoDeuteronomio.Add(My.Resources._0186)
        ' Last Add of the Pentateuco section. This list ends at index 33 with Count 34, and the
        ' next line starts the second Old Testament group.
        sLibriAnticoTestamentoPentateucoDeuteronomio.Add(My.Resources._0187)

        ' Index 1 in the Old Testament group list. Its book list below holds sixteen names, in the
        ' order of the blocks that follow.
        sLibriAnticoTestamento.Add("Libri Storici")

        ' Book names of Libri Storici. Adding or moving a book here shifts the index of every
        ' later book in this group.
        If sLibriAnticoTestamentoLibriStorici Is Nothing Then

            ' Created on the first call. It ends with 16 names, but each one is added only just
            ' before its own chapter block, so the list is partly filled while the later blocks
            ' run.
            sLibriAnticoTestamentoLibriStorici = New ArrayList

        Else
            ' A second call without this Clear would start the second pass at index 16. The first
            ' sixteen names would stay in front of the new ones.
            sLibriAnticoTestamentoLibriStorici.Clear()
        End If

        ' Index 0 in Libri Storici. The displayed text carries the accent while the field name
        ' does not. Nothing in this method ties the display string to the field by spelling.
        sLibriAnticoTestamentoLibriStorici.Add("Giosuè")

        ' Each book keeps its own field, so clearing this chapter list touches no other book's
        ' list.
        If sLibriAnticoTestamentoLibriStoriciGiosue Is Nothing Then

            sLibriAnticoTestamentoLibriStoriciGiosue = New ArrayList

        Else
            sLibriAnticoTestamentoLibriStoriciGiosue.Clear()
        End If

        ' 24 entries, _0188 through _0211. The blank lines inside the run do not affect order;
        ' only the sequence of Add calls does.
        sLibriAnticoTestamentoLibriStoriciGiosue.Add(My.Resources._0188)
        ' Index 1, chapter 2. Here index i holds _0188 + i.
        sLibriAnticoTestamentoLibriStoriciGiosue.Add(My.Resources._0189)
        sLibriAnticoTestamentoLibriStoriciGiosue.Add(My.Resources._0190)
        sLibriAnticoTestamentoLibriStoriciGiosue.Add(My.Resources._0191)
        sLibriAnticoTestamentoLibriStoriciGiosue.Add(My.Resources._0192)
        sLibriAnticoTestamentoLibriStoriciGiosue.Add(My.Resources._0193)
        sLibriAnticoTestamentoLibriStoriciGiosue.Add(My.Resources._0194)
        sLibriAnticoTestamentoLibriStoriciGiosue.Add(My.Resources._0195)
        sLibriAnticoTestamentoLibriStoriciGiosue.Add(My.Resources._0196)
        sLibriAnticoTestamentoLibriStoriciGiosue.Add(My.Resources._0197)
        sLibriAnticoTestamentoLibriStoriciGiosue.Add(My.Resources._0198)

        ' _0199 sits at index 11, chapter 12, even though a blank line comes just before it.
        sLibriAnticoTestamentoLibriStoriciGiosue.Add(My.Resources._0199)
        sLibriAnticoTestamentoLibriStoriciGiosue.Add(My.Resources._0200)
        sLibriAnticoTestamentoLibriStoriciGiosue.Add(My.Resources._0201)
        sLibriAnticoTestamentoLibriStoriciGiosue.Add(My.Resources._0202)
        sLibriAnticoTestamentoLibriStoriciGiosue.Add(My.Resources._0203)
        sLibriAnticoTestamentoLibriStoriciGiosue.Add(My.Resources._0204)
        sLibriAnticoTestamentoLibriStoriciGiosue.Add(My.Resources._0205)
        sLibriAnticoTestamentoLibriStoriciGiosue.Add(My.Resources._0206)
        sLibriAnticoTestamentoLibriStoriciGiosue.Add(My.Resources._0207)
        sLibriAnticoTestamentoLibriStoriciGiosue.Add(My.Resources._0208)
        sLibriAnticoTestamentoLibriStoriciGiosue.Add(My.Resources._0209)
        sLibriAnticoTestamentoLibriStoriciGiosue.Add(My.Resources._0210)

        ' Index 23, the last of this list, so Count is 24.
        sLibriAnticoTestamentoLibriStoriciGiosue.Add(My.Resources._0211)

        ' Index 1 in Libri Storici.
        sLibriAnticoTestamentoLibriStorici.Add("Giudici")

        ' Create-or-clear for the Giudici chapters, which sit at position 1 in the Libri Storici
        ' order.
        If sLibriAnticoTestamentoLibriStoriciGiudici Is Nothing Then

            sLibriAnticoTestamentoLibriStoriciGiudici = New ArrayList

        Else
            sLibriAnticoTestamentoLibriStoriciGiudici.Clear()
        End If
        ' 21 entries, _0212 through _0232. Chapter 21 is the last index, 20.
        sLibriAnticoTestamentoLibriStoriciGiudici.Add(My.Resources._0212)
        ' Index 1, chapter 2. The base for this list is _0212.
        sLibriAnticoTestamentoLibriStoriciGiudici.Add(My.Resources._0213)
        sLibriAnticoTestamentoLibriStoriciGiudici.Add(My.Resources._0214)
        sLibriAnticoTestamentoLibriStoriciGiudici.Add(My.Resources._0215)
        sLibriAnticoTestamentoLibriStoriciGiudici.Add(My.Resources._0216)
        sLibriAnticoTestamentoLibriStoriciGiudici.Add(My.Resources._0217)
        sLibriAnticoTestamentoLibriStoriciGiudici.Add(My.Resources._0218)
        sLibriAnticoTestamentoLibriStoriciGiudici.Add(My.Resources._0219)
        sLibriAnticoTestamentoLibriStoriciGiudici.Add(My.Resources._0220)
        sLibriAnticoTestamentoLibriStoriciGiudici.Add(My.Resources._0221)
        ' _0222 is index 10, chapter 11: 222 - 212 = 10.
        sLibriAnticoTestamentoLibriStoriciGiudici.Add(My.Resources._0222)
        sLibriAnticoTestamentoLibriStoriciGiudici.Add(My.Resources._0223)
        sLibriAnticoTestamentoLibriStoriciGiudici.Add(My.Resources._0224)
        sLibriAnticoTestamentoLibriStoriciGiudici.Add(My.Resources._0225)
        sLibriAnticoTestamentoLibriStoriciGiudici.Add(My.Resources._0226)
        sLibriAnticoTestamentoLibriStoriciGiudici.Add(My.Resources._0227)
        sLibriAnticoTestamentoLibriStoriciGiudici.Add(My.Resources._0228)
        sLibriAnticoTestamentoLibriStoriciGiudici.Add(My.Resources._0229)
        sLibriAnticoTestamentoLibriStoriciGiudici.Add(My.Resources._0230)

        ' _0231 is index 19, chapter 20. Only the one Add after it remains in this list.
        sLibriAnticoTestamentoLibriStoriciGiudici.Add(My.Resources._0231)

        sLibriAnticoTestamentoLibriStoriciGiudici.Add(My.Resources._0232)


        ' Index 2 in Libri Storici.
        sLibriAnticoTestamentoLibriStorici.Add("Ruth")

        ' Create-or-clear for the shortest list so far in Libri Storici.
        If sLibriAnticoTestamentoLibriStoriciRuth Is Nothing Then

            sLibriAnticoTestamentoLibriStoriciRuth = New ArrayList

        Else
            sLibriAnticoTestamentoLibriStoriciRuth.Clear()
        End If

        ' 4 entries, _0233 through _0236, so valid indexes are 0 to 3.
        sLibriAnticoTestamentoLibriStoriciRuth.Add(My.Resources._0233)
        ' Index 1, chapter 2.
        sLibriAnticoTestamentoLibriStoriciRuth.Add(My.Resources._0234)
        sLibriAnticoTestamentoLibriStoriciRuth.Add(My.Resources._0235)
        ' Index 3 and the last Add here, so Count is 4. The next resource, _0237, goes to a
        ' different book.
        sLibriAnticoTestamentoLibriStoriciRuth.Add(My.Resources._0236)


        ' Index 3 in Libri Storici. The first and second books of Samuele are separate entries,
        ' each with its own chapter list.
        sLibriAnticoTestamentoLibriStorici.Add("Il primo libro di Samuele")

        ' The first book of Samuele gets its own field. Its chapters never mix with the second
        ' book's, even though the resource numbers run straight on.
        If sLibriAnticoTestamentoLibriStoriciSamuele1 Is Nothing Then

            sLibriAnticoTestamentoLibriStoriciSamuele1 = New ArrayList

        Else
            sLibriAnticoTestamentoLibriStoriciSamuele1.Clear()
        End If
        ' 31 entries, _0237 through _0267. Chapter 16 is index 15, _0252.
        sLibriAnticoTestamentoLibriStoriciSamuele1.Add(My.Resources._0237)
        ' Index 1, chapter 2. Index i holds _0237 + i.
        sLibriAnticoTestamentoLibriStoriciSamuele1.Add(My.Resources._0238)
        sLibriAnticoTestamentoLibriStoriciSamuele1.Add(My.Resources._0239)
        sLibriAnticoTestamentoLibriStoriciSamuele1.Add(My.Resources._0240)
        sLibriAnticoTestamentoLibriStoriciSamuele1.Add(My.Resources._0241)
        sLibriAnticoTestamentoLibriStoriciSamuele1.Add(My.Resources._0242)
        sLibriAnticoTestamentoLibriStoriciSamuele1.Add(My.Resources._0243)
        sLibriAnticoTestamentoLibriStoriciSamuele1.Add(My.Resources._0244)
        sLibriAnticoTestamentoLibriStoriciSamuele1.Add(My.Resources._0245)
        sLibriAnticoTestamentoLibriStoriciSamuele1.Add(My.Resources._0246)
        sLibriAnticoTestamentoLibriStoriciSamuele1.Add(My.Resources._0247)
        sLibriAnticoTestamentoLibriStoriciSamuele1.Add(My.Resources._0248)
        sLibriAnticoTestamentoLibriStoriciSamuele1.Add(My.Resources._0249)
        sLibriAnticoTestamentoLibriStoriciSamuele1.Add(My.Resources._0250)
        sLibriAnticoTestamentoLibriStoriciSamuele1.Add(My.Resources._0251)
        sLibriAnticoTestamentoLibriStoriciSamuele1.Add(My.Resources._0252)
        sLibriAnticoTestamentoLibriStoriciSamuele1.Add(My.Resources._0253)
        sLibriAnticoTestamentoLibriStoriciSamuele1.Add(My.Resources._0254)
        sLibriAnticoTestamentoLibriStoriciSamuele1.Add(My.Resources._0255)
        sLibriAnticoTestamentoLibriStoriciSamuele1.Add(My.Resources._0256)
        ' _0257 is index 20, chapter 21.
        sLibriAnticoTestamentoLibriStoriciSamuele1.Add(My.Resources._0257)
        sLibriAnticoTestamentoLibriStoriciSamuele1.Add(My.Resources._0258)
        sLibriAnticoTestamentoLibriStoriciSamuele1.Add(My.Resources._0259)
        sLibriAnticoTestamentoLibriStoriciSamuele1.Add(My.Resources._0260)
        sLibriAnticoTestamentoLibriStoriciSamuele1.Add(My.Resources._0261)
        sLibriAnticoTestamentoLibriStoriciSamuele1.Add(My.Resources._0262)
        sLibriAnticoTestamentoLibriStoriciSamuele1.Add(My.Resources._0263)
        sLibriAnticoTestamentoLibriStoriciSamuele1.Add(My.Resources._0264)
        sLibriAnticoTestamentoLibriStoriciSamuele1.Add(My.Resources._0265)
        sLibriAnticoTestamentoLibriStoriciSamuele1.Add(My.Resources._0266)
        ' Index 30, the last of this list, so Count is 31.
        sLibriAnticoTestamentoLibriStoriciSamuele1.Add(My.Resources._0267)

        ' Index 4 in Libri Storici, directly after the first book.
        sLibriAnticoTestamentoLibriStorici.Add("Il secondo libro di Samuele")

        ' Create-or-clear for the second book of Samuele. Its first entry goes in at index 0 of a
        ' separate list.
        If sLibriAnticoTestamentoLibriStoriciSamuele2 Is Nothing Then

            sLibriAnticoTestamentoLibriStoriciSamuele2 = New ArrayList

        Else
            sLibriAnticoTestamentoLibriStoriciSamuele2.Clear()
        End If


        ' 24 entries, _0268 through _0291. Numbering restarts at index 0 for this book; it does
        ' not continue from the previous book's 31.
        sLibriAnticoTestamentoLibriStoriciSamuele2.Add(My.Resources._0268)
        ' Index 1, chapter 2. The base is _0268.
        sLibriAnticoTestamentoLibriStoriciSamuele2.Add(My.Resources._0269)
        sLibriAnticoTestamentoLibriStoriciSamuele2.Add(My.Resources._0270)
        sLibriAnticoTestamentoLibriStoriciSamuele2.Add(My.Resources._0271)
        sLibriAnticoTestamentoLibriStoriciSamuele2.Add(My.Resources._0272)
        sLibriAnticoTestamentoLibriStoriciSamuele2.Add(My.Resources._0273)
        sLibriAnticoTestamentoLibriStoriciSamuele2.Add(My.Resources._0274)
        sLibriAnticoTestamentoLibriStoriciSamuele2.Add(My.Resources._0275)
        sLibriAnticoTestamentoLibriStoriciSamuele2.Add(My.Resources._0276)
        sLibriAnticoTestamentoLibriStoriciSamuele2.Add(My.Resources._0277)
        sLibriAnticoTestamentoLibriStoriciSamuele2.Add(My.Resources._0278)
        sLibriAnticoTestamentoLibriStoriciSamuele2.Add(My.Resources._0279)
        ' _0280 is index 12, chapter 13: 280 - 268 = 12.
        sLibriAnticoTestamentoLibriStoriciSamuele2.Add(My.Resources._0280)
        sLibriAnticoTestamentoLibriStoriciSamuele2.Add(My.Resources._0281)
        sLibriAnticoTestamentoLibriStoriciSamuele2.Add(My.Resources._0282)
        sLibriAnticoTestamentoLibriStoriciSamuele2.Add(My.Resources._0283)
        sLibriAnticoTestamentoLibriStoriciSamuele2.Add(My.Resources._0284)
        sLibriAnticoTestamentoLibriStoriciSamuele2.Add(My.Resources._0285)
        sLibriAnticoTestamentoLibriStoriciSamuele2.Add(My.Resources._0286)
        sLibriAnticoTestamentoLibriStoriciSamuele2.Add(My.Resources._0287)
        sLibriAnticoTestamentoLibriStoriciSamuele2.Add(My.Resources._0288)
        sLibriAnticoTestamentoLibriStoriciSamuele2.Add(My.Resources._0289)
        sLibriAnticoTestamentoLibriStoriciSamuele2.Add(My.Resources._0290)
        ' Index 23, so Count is 24. The next resource, _0292, starts the first book of Re.
        sLibriAnticoTestamentoLibriStoriciSamuele2.Add(My.Resources._0291)

        ' Index 5 in Libri Storici.
        sLibriAnticoTestamentoLibriStorici.Add("Il primo libro dei Re")

        ' Create-or-clear for the first book of Re, at position 5 in the Libri Storici order.
        If sLibriAnticoTestamentoLibriStoriciRe1 Is Nothing Then

            sLibriAnticoTestamentoLibriStoriciRe1 = New ArrayList

        Else
            sLibriAnticoTestamentoLibriStoriciRe1.Clear()
        End If

        ' 22 entries, _0292 through _0313.
        sLibriAnticoTestamentoLibriStoriciRe1.Add(My.Resources._0292)
        ' Index 1, chapter 2. Index i holds _0292 + i.
        sLibriAnticoTestamentoLibriStoriciRe1.Add(My.Resources._0293)
        sLibriAnticoTestamentoLibriStoriciRe1.Add(My.Resources._0294)
        sLibriAnticoTestamentoLibriStoriciRe1.Add(My.Resources._0295)
        sLibriAnticoTestamentoLibriStoriciRe1.Add(My.Resources._0296)
        sLibriAnticoTestamentoLibriStoriciRe1.Add(My.Resources._0297)
        sLibriAnticoTestamentoLibriStoriciRe1.Add(My.Resources._0298)
        sLibriAnticoTestamentoLibriStoriciRe1.Add(My.Resources._0299)
        sLibriAnticoTestamentoLibriStoriciRe1.Add(My.Resources._0300)
        sLibriAnticoTestamentoLibriStoriciRe1.Add(My.Resources._0301)
        ' _0302 is index 10, chapter 11.
        sLibriAnticoTestamentoLibriStoriciRe1.Add(My.Resources._0302)
        sLibriAnticoTestamentoLibriStoriciRe1.Add(My.Resources._0303)
        sLibriAnticoTestamentoLibriStoriciRe1.Add(My.Resources._0304)
        sLibriAnticoTestamentoLibriStoriciRe1.Add(My.Resources._0305)
        sLibriAnticoTestamentoLibriStoriciRe1.Add(My.Resources._0306)
        sLibriAnticoTestamentoLibriStoriciRe1.Add(My.Resources._0307)
        sLibriAnticoTestamentoLibriStoriciRe1.Add(My.Resources._0308)
        sLibriAnticoTestamentoLibriStoriciRe1.Add(My.Resources._0309)
        sLibriAnticoTestamentoLibriStoriciRe1.Add(My.Resources._0310)
        sLibriAnticoTestamentoLibriStoriciRe1.Add(My.Resources._0311)
        sLibriAnticoTestamentoLibriStoriciRe1.Add(My.Resources._0312)
        ' Index 21, the last of this list, so Count is 22.
        sLibriAnticoTestamentoLibriStoriciRe1.Add(My.Resources._0313)


        ' Index 6 in Libri Storici.
        sLibriAnticoTestamentoLibriStorici.Add("Il secondo libro dei Re")

        ' Create-or-clear for the second book of Re, at position 6.
        If sLibriAnticoTestamentoLibriStoriciRe2 Is Nothing Then

            sLibriAnticoTestamentoLibriStoriciRe2 = New ArrayList

        Else
            sLibriAnticoTestamentoLibriStoriciRe2.Clear()
        End If


        ' 25 entries, _0314 through _0338. The last Add sits after a blank line but is still index
        ' 24.
        sLibriAnticoTestamentoLibriStoriciRe2.Add(My.Resources._0314)
        ' Index 1, chapter 2. The base is _0314.
        sLibriAnticoTestamentoLibriStoriciRe2.Add(My.Resources._0315)
        sLibriAnticoTestamentoLibriStoriciRe2.Add(My.Resources._0316)
        sLibriAnticoTestamentoLibriStoriciRe2.Add(My.Resources._0317)
        sLibriAnticoTestamentoLibriStoriciRe2.Add(My.Resources._0318)
        sLibriAnticoTestamentoLibriStoriciRe2.Add(My.Resources._0319)
        sLibriAnticoTestamentoLibriStoriciRe2.Add(My.Resources._0320)
        sLibriAnticoTestamentoLibriStoriciRe2.Add(My.Resources._0321)
        sLibriAnticoTestamentoLibriStoriciRe2.Add(My.Resources._0322)
        sLibriAnticoTestamentoLibriStoriciRe2.Add(My.Resources._0323)
        sLibriAnticoTestamentoLibriStoriciRe2.Add(My.Resources._0324)
        sLibriAnticoTestamentoLibriStoriciRe2.Add(My.Resources._0325)
        ' _0326 is index 12, chapter 13.
        sLibriAnticoTestamentoLibriStoriciRe2.Add(My.Resources._0326)
        sLibriAnticoTestamentoLibriStoriciRe2.Add(My.Resources._0327)
        sLibriAnticoTestamentoLibriStoriciRe2.Add(My.Resources._0328)
        sLibriAnticoTestamentoLibriStoriciRe2.Add(My.Resources._0329)
        sLibriAnticoTestamentoLibriStoriciRe2.Add(My.Resources._0330)
        sLibriAnticoTestamentoLibriStoriciRe2.Add(My.Resources._0331)
        sLibriAnticoTestamentoLibriStoriciRe2.Add(My.Resources._0332)
        sLibriAnticoTestamentoLibriStoriciRe2.Add(My.Resources._0333)
        sLibriAnticoTestamentoLibriStoriciRe2.Add(My.Resources._0334)
        sLibriAnticoTestamentoLibriStoriciRe2.Add(My.Resources._0335)
        sLibriAnticoTestamentoLibriStoriciRe2.Add(My.Resources._0336)
        ' _0337 is index 23, the second-to-last entry of this list.
        sLibriAnticoTestamentoLibriStoriciRe2.Add(My.Resources._0337)

        sLibriAnticoTestamentoLibriStoriciRe2.Add(My.Resources._0338)

        ' Index 7 in Libri Storici.
        sLibriAnticoTestamentoLibriStorici.Add("Il primo libro delle Cronache")

        ' Create-or-clear for the first book of Cronache, at position 7.
        If sLibriAnticoTestamentoLibriStoriciCronache1 Is Nothing Then

            sLibriAnticoTestamentoLibriStoriciCronache1 = New ArrayList

        Else
            sLibriAnticoTestamentoLibriStoriciCronache1.Clear()
        End If

        ' 29 entries, _0339 through _0367. Chapter 29 is index 28, the final Add of this block.
        sLibriAnticoTestamentoLibriStoriciCronache1.Add(My.Resources._0339)
        ' Index 1, chapter 2. Index i holds _0339 + i.
        sLibriAnticoTestamentoLibriStoriciCronache1.Add(My.Resources._0340)
        sLibriAnticoTestamentoLibriStoriciCronache1.Add(My.Resources._0341)
        sLibriAnticoTestamentoLibriStoriciCronache1.Add(My.Resources._0342)
        sLibriAnticoTestamentoLibriStoriciCronache1.Add(My.Resources._0343)
        sLibriAnticoTestamentoLibriStoriciCronache1.Add(My.Resources._0344)
        sLibriAnticoTestamentoLibriStoriciCronache1.Add(My.Resources._0345)
        sLibriAnticoTestamentoLibriStoriciCronache1.Add(My.Resources._0346)
        sLibriAnticoTestamentoLibriStoriciCronache1.Add(My.Resources._0347)
        sLibriAnticoTestamentoLibriStoriciCronache1.Add(My.Resources._0348)
        sLibriAnticoTestamentoLibriStoriciCronache1.Add(My.Resources._0349)
        sLibriAnticoTestamentoLibriStoriciCronache1.Add(My.Resources._0350)
        sLibriAnticoTestamentoLibriStoriciCronache1.Add(My.Resources._0351)
        ' _0352 is index 13, chapter 14: 352 - 339 = 13.
        sLibriAnticoTestamentoLibriStoriciCronache1.Add(My.Resources._0352)
        sLibriAnticoTestamentoLibriStoriciCronache1.Add(My.Resources._0353)
        sLibriAnticoTestamentoLibriStoriciCronache1.Add(My.Resources._0354)
        sLibriAnticoTestamentoLibriStoriciCronache1.Add(My.Resources._0355)
        sLibriAnticoTestamentoLibriStoriciCronache1.Add(My.Resources._0356)
        sLibriAnticoTestamentoLibriStoriciCronache1.Add(My.Resources._0357)
        sLibriAnticoTestamentoLibriStoriciCronache1.Add(My.Resources._0358)
        sLibriAnticoTestamentoLibriStoriciCronache1.Add(My.Resources._0359)
        sLibriAnticoTestamentoLibriStoriciCronache1.Add(My.Resources._0360)
        sLibriAnticoTestamentoLibriStoriciCronache1.Add(My.Resources._0361)
        sLibriAnticoTestamentoLibriStoriciCronache1.Add(My.Resources._0362)
        sLibriAnticoTestamentoLibriStoriciCronache1.Add(My.Resources._0363)
        sLibriAnticoTestamentoLibriStoriciCronache1.Add(My.Resources._0364)
        sLibriAnticoTestamentoLibriStoriciCronache1.Add(My.Resources._0365)
        ' _0366 is index 27. One more Add follows after the blank line.
        sLibriAnticoTestamentoLibriStoriciCronache1.Add(My.Resources._0366)

        sLibriAnticoTestamentoLibriStoriciCronache1.Add(My.Resources._0367)

        ' Index 8 in Libri Storici.
        sLibriAnticoTestamentoLibriStorici.Add("Il secondo libro delle Cronache")

        ' Create-or-clear for the second book of Cronache, at position 8.
        If sLibriAnticoTestamentoLibriStoriciCronache2 Is Nothing Then

            sLibriAnticoTestamentoLibriStoriciCronache2 = New ArrayList

        Else
            sLibriAnticoTestamentoLibriStoriciCronache2.Clear()
        End If

        ' 36 entries, _0368 through _0403. Chapter 36 is index 35.
        sLibriAnticoTestamentoLibriStoriciCronache2.Add(My.Resources._0368)
        ' Index 1, chapter 2. The base is _0368.
        sLibriAnticoTestamentoLibriStoriciCronache2.Add(My.Resources._0369)
        sLibriAnticoTestamentoLibriStoriciCronache2.Add(My.Resources._0370)
        sLibriAnticoTestamentoLibriStoriciCronache2.Add(My.Resources._0371)
        sLibriAnticoTestamentoLibriStoriciCronache2.Add(My.Resources._0372)
        sLibriAnticoTestamentoLibriStoriciCronache2.Add(My.Resources._0373)
        sLibriAnticoTestamentoLibriStoriciCronache2.Add(My.Resources._0374)
        sLibriAnticoTestamentoLibriStoriciCronache2.Add(My.Resources._0375)
        sLibriAnticoTestamentoLibriStoriciCronache2.Add(My.Resources._0376)
        sLibriAnticoTestamentoLibriStoriciCronache2.Add(My.Resources._0377)
        sLibriAnticoTestamentoLibriStoriciCronache2.Add(My.Resources._0378)
        sLibriAnticoTestamentoLibriStoriciCronache2.Add(My.Resources._0379)
        sLibriAnticoTestamentoLibriStoriciCronache2.Add(My.Resources._0380)
        sLibriAnticoTestamentoLibriStoriciCronache2.Add(My.Resources._0381)
        sLibriAnticoTestamentoLibriStoriciCronache2.Add(My.Resources._0382)
        sLibriAnticoTestamentoLibriStoriciCronache2.Add(My.Resources._0383)
        sLibriAnticoTestamentoLibriStoriciCronache2.Add(My.Resources._0384)
        sLibriAnticoTestamentoLibriStoriciCronache2.Add(My.Resources._0385)
        sLibriAnticoTestamentoLibriStoriciCronache2.Add(My.Resources._0386)
        sLibriAnticoTestamentoLibriStoriciCronache2.Add(My.Resources._0387)
        ' _0388 is index 20, chapter 21.
        sLibriAnticoTestamentoLibriStoriciCronache2.Add(My.Resources._0388)
        sLibriAnticoTestamentoLibriStoriciCronache2.Add(My.Resources._0389)
        sLibriAnticoTestamentoLibriStoriciCronache2.Add(My.Resources._0390)
        sLibriAnticoTestamentoLibriStoriciCronache2.Add(My.Resources._0391)
        sLibriAnticoTestamentoLibriStoriciCronache2.Add(My.Resources._0392)
        sLibriAnticoTestamentoLibriStoriciCronache2.Add(My.Resources._0393)
        sLibriAnticoTestamentoLibriStoriciCronache2.Add(My.Resources._0394)
        sLibriAnticoTestamentoLibriStoriciCronache2.Add(My.Resources._0395)
        sLibriAnticoTestamentoLibriStoriciCronache2.Add(My.Resources._0396)
        sLibriAnticoTestamentoLibriStoriciCronache2.Add(My.Resources._0397)
        sLibriAnticoTestamentoLibriStoriciCronache2.Add(My.Resources._0398)
        sLibriAnticoTestamentoLibriStoriciCronache2.Add(My.Resources._0399)
        sLibriAnticoTestamentoLibriStoriciCronache2.Add(My.Resources._0400)
        sLibriAnticoTestamentoLibriStoriciCronache2.Add(My.Resources._0401)
        ' _0402 is index 34, just before the final entry.
        sLibriAnticoTestamentoLibriStoriciCronache2.Add(My.Resources._0402)

        sLibriAnticoTestamentoLibriStoriciCronache2.Add(My.Resources._0403)

        ' Index 9 in Libri Storici.
        sLibriAnticoTestamentoLibriStorici.Add("Esdra")

        ' Create-or-clear for Esdra, at position 9 in the Libri Storici order.
        If sLibriAnticoTestamentoLibriStoriciEsdra Is Nothing Then

            sLibriAnticoTestamentoLibriStoriciEsdra = New ArrayList

        Else
            sLibriAnticoTestamentoLibriStoriciEsdra.Clear()
        End If

        ' 10 entries, _0404 through _0413, so valid indexes are 0 to 9.
        sLibriAnticoTestamentoLibriStoriciEsdra.Add(My.Resources._0404)
        ' Index 1, chapter 2. Index i holds _0404 + i.
        sLibriAnticoTestamentoLibriStoriciEsdra.Add(My.Resources._0405)
        sLibriAnticoTestamentoLibriStoriciEsdra.Add(My.Resources._0406)
        sLibriAnticoTestamentoLibriStoriciEsdra.Add(My.Resources._0407)
        sLibriAnticoTestamentoLibriStoriciEsdra.Add(My.Resources._0408)
        sLibriAnticoTestamentoLibriStoriciEsdra.Add(My.Resources._0409)
        sLibriAnticoTestamentoLibriStoriciEsdra.Add(My.Resources._0410)
        sLibriAnticoTestamentoLibriStoriciEsdra.Add(My.Resources._0411)

        ' _0412 is index 8, chapter 9, whatever the blank lines around it.
        sLibriAnticoTestamentoLibriStoriciEsdra.Add(My.Resources._0412)

        ' The tenth and last Add of this list, index 9.
        sLibriAnticoTestamentoLibriStoriciEsdra.Add(My.Resources._0413)

        ' Index 10 in Libri Storici.
        sLibriAnticoTestamentoLibriStorici.Add("Neemia")

        ' Create-or-clear for Neemia, at position 10.
        If sLibriAnticoTestamentoLibriStoriciNeemia Is Nothing Then

            sLibriAnticoTestamentoLibriStoriciNeemia = New ArrayList

        Else
            sLibriAnticoTestamentoLibriStoriciNeemia.Clear()
        End If

        ' 13 entries, _0414 through _0426.
        sLibriAnticoTestamentoLibriStoriciNeemia.Add(My.Resources._0414)
        ' Index 1, chapter 2. The base is _0414.
        sLibriAnticoTestamentoLibriStoriciNeemia.Add(My.Resources._0415)
        sLibriAnticoTestamentoLibriStoriciNeemia.Add(My.Resources._0416)
        sLibriAnticoTestamentoLibriStoriciNeemia.Add(My.Resources._0417)
        sLibriAnticoTestamentoLibriStoriciNeemia.Add(My.Resources._0418)
        sLibriAnticoTestamentoLibriStoriciNeemia.Add(My.Resources._0419)
        sLibriAnticoTestamentoLibriStoriciNeemia.Add(My.Resources._0420)
        sLibriAnticoTestamentoLibriStoriciNeemia.Add(My.Resources._0421)
        sLibriAnticoTestamentoLibriStoriciNeemia.Add(My.Resources._0422)
        sLibriAnticoTestamentoLibriStoriciNeemia.Add(My.Resources._0423)
        sLibriAnticoTestamentoLibriStoriciNeemia.Add(My.Resources._0424)
        sLibriAnticoTestamentoLibriStoriciNeemia.Add(My.Resources._0425)
        ' Index 12, so Count is 13.
        sLibriAnticoTestamentoLibriStoriciNeemia.Add(My.Resources._0426)

        ' Index 11 in Libri Storici.
        sLibriAnticoTestamentoLibriStorici.Add("Tobia")

        ' Create-or-clear for Tobia, at position 11.
        If sLibriAnticoTestamentoLibriStoriciTobia Is Nothing Then

            sLibriAnticoTestamentoLibriStoriciTobia = New ArrayList

        Else
            sLibriAnticoTestamentoLibriStoriciTobia.Clear()
        End If

        ' 14 entries, _0427 through _0440. Chapter 9 is index 8, _0435.
        sLibriAnticoTestamentoLibriStoriciTobia.Add(My.Resources._0427)
        ' Index 1, chapter 2. Index i holds _0427 + i.
        sLibriAnticoTestamentoLibriStoriciTobia.Add(My.Resources._0428)
        sLibriAnticoTestamentoLibriStoriciTobia.Add(My.Resources._0429)
        sLibriAnticoTestamentoLibriStoriciTobia.Add(My.Resources._0430)
        sLibriAnticoTestamentoLibriStoriciTobia.Add(My.Resources._0431)
        sLibriAnticoTestamentoLibriStoriciTobia.Add(My.Resources._0432)
        sLibriAnticoTestamentoLibriStoriciTobia.Add(My.Resources._0433)
        sLibriAnticoTestamentoLibriStoriciTobia.Add(My.Resources._0434)

        sLibriAnticoTestamentoLibriStoriciTobia.Add(My.Resources._0435)

        sLibriAnticoTestamentoLibriStoriciTobia.Add(My.Resources._0436)
        sLibriAnticoTestamentoLibriStoriciTobia.Add(My.Resources._0437)
        sLibriAnticoTestamentoLibriStoriciTobia.Add(My.Resources._0438)
        sLibriAnticoTestamentoLibriStoriciTobia.Add(My.Resources._0439)
        ' Index 13, the last of this list, so Count is 14.
        sLibriAnticoTestamentoLibriStoriciTobia.Add(My.Resources._0440)

        ' Index 12 in Libri Storici.
        sLibriAnticoTestamentoLibriStorici.Add("Giuditta")

        ' Create-or-clear for Giuditta, at position 12.
        If sLibriAnticoTestamentoLibriStoriciGiuditta Is Nothing Then

            sLibriAnticoTestamentoLibriStoriciGiuditta = New ArrayList

        Else
            sLibriAnticoTestamentoLibriStoriciGiuditta.Clear()
        End If

        ' 16 entries, _0441 through _0456.
        sLibriAnticoTestamentoLibriStoriciGiuditta.Add(My.Resources._0441)
        ' Index 1, chapter 2. The base is _0441.
        sLibriAnticoTestamentoLibriStoriciGiuditta.Add(My.Resources._0442)
        sLibriAnticoTestamentoLibriStoriciGiuditta.Add(My.Resources._0443)
        sLibriAnticoTestamentoLibriStoriciGiuditta.Add(My.Resources._0444)
        sLibriAnticoTestamentoLibriStoriciGiuditta.Add(My.Resources._0445)
        sLibriAnticoTestamentoLibriStoriciGiuditta.Add(My.Resources._0446)
        sLibriAnticoTestamentoLibriStoriciGiuditta.Add(My.Resources._0447)
        sLibriAnticoTestamentoLibriStoriciGiuditta.Add(My.Resources._0448)
        sLibriAnticoTestamentoLibriStoriciGiuditta.Add(My.Resources._0449)
        sLibriAnticoTestamentoLibriStoriciGiuditta.Add(My.Resources._0450)
        sLibriAnticoTestamentoLibriStoriciGiuditta.Add(My.Resources._0451)
        sLibriAnticoTestamentoLibriStoriciGiuditta.Add(My.Resources._0452)
        sLibriAnticoTestamentoLibriStoriciGiuditta.Add(My.Resources._0453)
        sLibriAnticoTestamentoLibriStoriciGiuditta.Add(My.Resources._0454)
        sLibriAnticoTestamentoLibriStoriciGiuditta.Add(My.Resources._0455)

        ' Index 15, so Count is 16.
        sLibriAnticoTestamentoLibriStoriciGiuditta.Add(My.Resources._0456)

        ' Index 13 in Libri Storici.
        sLibriAnticoTestamentoLibriStorici.Add("Ester")

        ' Create-or-clear for Ester, at position 13.
        If sLibriAnticoTestamentoLibriStoriciEster Is Nothing Then

            sLibriAnticoTestamentoLibriStoriciEster = New ArrayList

        Else
            sLibriAnticoTestamentoLibriStoriciEster.Clear()
        End If

        ' 10 entries, _0457 through _0466.
        sLibriAnticoTestamentoLibriStoriciEster.Add(My.Resources._0457)
        ' Index 1, chapter 2. Index i holds _0457 + i.
        sLibriAnticoTestamentoLibriStoriciEster.Add(My.Resources._0458)
        sLibriAnticoTestamentoLibriStoriciEster.Add(My.Resources._0459)
        sLibriAnticoTestamentoLibriStoriciEster.Add(My.Resources._0460)
        sLibriAnticoTestamentoLibriStoriciEster.Add(My.Resources._0461)
        sLibriAnticoTestamentoLibriStoriciEster.Add(My.Resources._0462)
        sLibriAnticoTestamentoLibriStoriciEster.Add(My.Resources._0463)
        sLibriAnticoTestamentoLibriStoriciEster.Add(My.Resources._0464)
        sLibriAnticoTestamentoLibriStoriciEster.Add(My.Resources._0465)
        ' Index 9, the last of this list, so Count is 10.
        sLibriAnticoTestamentoLibriStoriciEster.Add(My.Resources._0466)

        ' Index 14 in Libri Storici. The two books of the Maccabei are separate names, as with
        ' Samuele, Re and Cronache.
        sLibriAnticoTestamentoLibriStorici.Add("Il primo libro dei Maccabei")

        ' Create-or-clear for the first book of Maccabei, at position 14.
        If sLibriAnticoTestamentoLibriStoriciMaccabei1 Is Nothing Then

            sLibriAnticoTestamentoLibriStoriciMaccabei1 = New ArrayList

        Else
            sLibriAnticoTestamentoLibriStoriciMaccabei1.Clear()
        End If

        ' 16 entries, _0467 through _0482.
        sLibriAnticoTestamentoLibriStoriciMaccabei1.Add(My.Resources._0467)
        ' Index 1, chapter 2. The base is _0467.
        sLibriAnticoTestamentoLibriStoriciMaccabei1.Add(My.Resources._0468)
        sLibriAnticoTestamentoLibriStoriciMaccabei1.Add(My.Resources._0469)
        sLibriAnticoTestamentoLibriStoriciMaccabei1.Add(My.Resources._0470)
        sLibriAnticoTestamentoLibriStoriciMaccabei1.Add(My.Resources._0471)
        sLibriAnticoTestamentoLibriStoriciMaccabei1.Add(My.Resources._0472)
        sLibriAnticoTestamentoLibriStoriciMaccabei1.Add(My.Resources._0473)
        sLibriAnticoTestamentoLibriStoriciMaccabei1.Add(My.Resources._0474)
        sLibriAnticoTestamentoLibriStoriciMaccabei1.Add(My.Resources._0475)
        sLibriAnticoTestamentoLibriStoriciMaccabei1.Add(My.Resources._0476)
        sLibriAnticoTestamentoLibriStoriciMaccabei1.Add(My.Resources._0477)
        sLibriAnticoTestamentoLibriStoriciMaccabei1.Add(My.Resources._0478)
        sLibriAnticoTestamentoLibriStoriciMaccabei1.Add(My.Resources._0479)
        sLibriAnticoTestamentoLibriStoriciMaccabei1.Add(My.Resources._0480)
        sLibriAnticoTestamentoLibriStoriciMaccabei1.Add(My.Resources._0481)
        ' Index 15, so Count is 16.
        sLibriAnticoTestamentoLibriStoriciMaccabei1.Add(My.Resources._0482)

        ' Index 15, the last name in Libri Storici. The group list holds 16 names, indexes 0 to
        ' 15.
        sLibriAnticoTestamentoLibriStorici.Add("Il secondo libro dei Maccabei")

        ' Create-or-clear for the last chapter list under Libri Storici.
        If sLibriAnticoTestamentoLibriStoriciMaccabei2 Is Nothing Then

            sLibriAnticoTestamentoLibriStoriciMaccabei2 = New ArrayList

        Else
            sLibriAnticoTestamentoLibriStoriciMaccabei2.Clear()
        End If

        ' 15 entries, _0483 through _0497. This closes the Libri Storici group before Libri
        ' Poetici begins.
        sLibriAnticoTestamentoLibriStoriciMaccabei2.Add(My.Resources._0483)
        ' Index 1, chapter 2. Index i holds _0483 + i.
        sLibriAnticoTestamentoLibriStoriciMaccabei2.Add(My.Resources._0484)
        sLibriAnticoTestamentoLibriStoriciMaccabei2.Add(My.Resources._0485)
        sLibriAnticoTestamentoLibriStoriciMaccabei2.Add(My.Resources._0486)
        sLibriAnticoTestamentoLibriStoriciMaccabei2.Add(My.Resources._0487)
        sLibriAnticoTestamentoLibriStoriciMaccabei2.Add(My.Resources._0488)
        sLibriAnticoTestamentoLibriStoriciMaccabei2.Add(My.Resources._0489)
        sLibriAnticoTestamentoLibriStoriciMaccabei2.Add(My.Resources._0490)
        sLibriAnticoTestamentoLibriStoriciMaccabei2.Add(My.Resources._0491)
        sLibriAnticoTestamentoLibriStoriciMaccabei2.Add(My.Resources._0492)
        sLibriAnticoTestamentoLibriStoriciMaccabei2.Add(My.Resources._0493)
        sLibriAnticoTestamentoLibriStoriciMaccabei2.Add(My.Resources._0494)
        sLibriAnticoTestamentoLibriStoriciMaccabei2.Add(My.Resources._0495)
        sLibriAnticoTestamentoLibriStoriciMaccabei2.Add(My.Resources._0496)

        ' Index 14, so Count is 15.
        sLibriAnticoTestamentoLibriStoriciMaccabei2.Add(My.Resources._0497)

        ' Index 2 in the Old Testament group list.
        sLibriAnticoTestamento.Add("Libri Poetici")

        ' Book names of Libri Poetici, seven in all: Giobbe 0, Salmi 1, Proverbi 2, Ecclesiaste o
        ' qoelet 3, Cantico dei cantici 4, Sapienza 5, Siracide 6.
        If sLibriAnticoTestamentoLibriPoetici Is Nothing Then

            ' Created on the first call. Like the other name lists it receives its entries one at
            ' a time, each just before the matching chapter block.
            sLibriAnticoTestamentoLibriPoetici = New ArrayList

        Else
            ' Without this Clear, a second pass would add a second "Giobbe" at index 7 instead of
            ' 0.
            sLibriAnticoTestamentoLibriPoetici.Clear()
        End If

        ' Index 0 in Libri Poetici.
        sLibriAnticoTestamentoLibriPoetici.Add("Giobbe")

        ' Create-or-clear for Giobbe, the first chapter list under Libri Poetici.
        If sLibriAnticoTestamentoLibriPoeticiGiobbe Is Nothing Then

            sLibriAnticoTestamentoLibriPoeticiGiobbe = New ArrayList

        Else
            sLibriAnticoTestamentoLibriPoeticiGiobbe.Clear()
        End If

        ' 42 entries, _0498 through _0539. Chapter 42 is index 41.
        sLibriAnticoTestamentoLibriPoeticiGiobbe.Add(My.Resources._0498)
        ' Index 1, chapter 2. Index i holds _0498 + i.
        sLibriAnticoTestamentoLibriPoeticiGiobbe.Add(My.Resources._0499)
        sLibriAnticoTestamentoLibriPoeticiGiobbe.Add(My.Resources._0500)
        sLibriAnticoTestamentoLibriPoeticiGiobbe.Add(My.Resources._0501)
        sLibriAnticoTestamentoLibriPoeticiGiobbe.Add(My.Resources._0502)
        sLibriAnticoTestamentoLibriPoeticiGiobbe.Add(My.Resources._0503)
        sLibriAnticoTestamentoLibriPoeticiGiobbe.Add(My.Resources._0504)
        sLibriAnticoTestamentoLibriPoeticiGiobbe.Add(My.Resources._0505)
        sLibriAnticoTestamentoLibriPoeticiGiobbe.Add(My.Resources._0506)
        sLibriAnticoTestamentoLibriPoeticiGiobbe.Add(My.Resources._0507)
        sLibriAnticoTestamentoLibriPoeticiGiobbe.Add(My.Resources._0508)
        sLibriAnticoTestamentoLibriPoeticiGiobbe.Add(My.Resources._0509)
        sLibriAnticoTestamentoLibriPoeticiGiobbe.Add(My.Resources._0510)
        sLibriAnticoTestamentoLibriPoeticiGiobbe.Add(My.Resources._0511)
        sLibriAnticoTestamentoLibriPoeticiGiobbe.Add(My.Resources._0512)
        sLibriAnticoTestamentoLibriPoeticiGiobbe.Add(My.Resources._0513)
        sLibriAnticoTestamentoLibriPoeticiGiobbe.Add(My.Resources._0514)
        sLibriAnticoTestamentoLibriPoeticiGiobbe.Add(My.Resources._0515)
        sLibriAnticoTestamentoLibriPoeticiGiobbe.Add(My.Resources._0516)
        sLibriAnticoTestamentoLibriPoeticiGiobbe.Add(My.Resources._0517)
        ' _0518 is index 20, chapter 21: 518 - 498 = 20.
        sLibriAnticoTestamentoLibriPoeticiGiobbe.Add(My.Resources._0518)
        sLibriAnticoTestamentoLibriPoeticiGiobbe.Add(My.Resources._0519)
        sLibriAnticoTestamentoLibriPoeticiGiobbe.Add(My.Resources._0520)
        sLibriAnticoTestamentoLibriPoeticiGiobbe.Add(My.Resources._0521)
        sLibriAnticoTestamentoLibriPoeticiGiobbe.Add(My.Resources._0522)
        sLibriAnticoTestamentoLibriPoeticiGiobbe.Add(My.Resources._0523)
        sLibriAnticoTestamentoLibriPoeticiGiobbe.Add(My.Resources._0524)
        sLibriAnticoTestamentoLibriPoeticiGiobbe.Add(My.Resources._0525)
        sLibriAnticoTestamentoLibriPoeticiGiobbe.Add(My.Resources._0526)
        sLibriAnticoTestamentoLibriPoeticiGiobbe.Add(My.Resources._0527)
        sLibriAnticoTestamentoLibriPoeticiGiobbe.Add(My.Resources._0528)
        ' _0529 is index 31, chapter 32.
        sLibriAnticoTestamentoLibriPoeticiGiobbe.Add(My.Resources._0529)
        sLibriAnticoTestamentoLibriPoeticiGiobbe.Add(My.Resources._0530)
        sLibriAnticoTestamentoLibriPoeticiGiobbe.Add(My.Resources._0531)
        sLibriAnticoTestamentoLibriPoeticiGiobbe.Add(My.Resources._0532)
        sLibriAnticoTestamentoLibriPoeticiGiobbe.Add(My.Resources._0533)
        sLibriAnticoTestamentoLibriPoeticiGiobbe.Add(My.Resources._0534)
        sLibriAnticoTestamentoLibriPoeticiGiobbe.Add(My.Resources._0535)
        sLibriAnticoTestamentoLibriPoeticiGiobbe.Add(My.Resources._0536)
        sLibriAnticoTestamentoLibriPoeticiGiobbe.Add(My.Resources._0537)
        sLibriAnticoTestamentoLibriPoeticiGiobbe.Add(My.Resources._0538)
        sLibriAnticoTestamentoLibriPoeticiGiobbe.Add(My.Resources._0539)


        ' Index 1 in Libri Poetici. Each psalm takes one slot in the list, the same way each
        ' chapter does in the other books.
        sLibriAnticoTestamentoLibriPoetici.Add("Salmi")

        ' Create-or-clear for Salmi. This list will hold the most entries of any list in the
        ' method.
        If sLibriAnticoTestamentoLibriPoeticiSalmi Is Nothing Then

            sLibriAnticoTestamentoLibriPoeticiSalmi = New ArrayList

        Else
            sLibriAnticoTestamentoLibriPoeticiSalmi.Clear()
        End If

        ' 150 entries, _0540 through _0689. Psalm n is at index n - 1; for example, psalm 23 is
        ' index 22, resource _0540 + 22 = _0562.
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0540)
        ' Index 1, psalm 2.
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0541)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0542)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0543)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0544)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0545)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0546)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0547)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0548)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0549)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0550)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0551)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0552)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0553)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0554)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0555)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0556)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0557)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0558)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0559)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0560)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0561)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0562)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0563)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0564)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0565)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0566)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0567)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0568)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0569)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0570)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0571)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0572)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0573)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0574)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0575)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0576)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0577)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0578)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0579)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0580)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0581)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0582)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0583)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0584)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0585)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0586)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0587)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0588)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0589)
        ' _0590 is index 50, psalm 51: 590 - 540 = 50.
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0590)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0591)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0592)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0593)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0594)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0595)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0596)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0597)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0598)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0599)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0600)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0601)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0602)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0603)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0604)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0605)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0606)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0607)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0608)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0609)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0610)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0611)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0612)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0613)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0614)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0615)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0616)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0617)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0618)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0619)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0620)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0621)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0622)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0623)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0624)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0625)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0626)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0627)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0628)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0629)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0630)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0631)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0632)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0633)
        ' _0634 is index 94, psalm 95.
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0634)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0635)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0636)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0637)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0638)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0639)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0640)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0641)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0642)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0643)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0644)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0645)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0646)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0647)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0648)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0649)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0650)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0651)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0652)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0653)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0654)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0655)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0656)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0657)
        ' _0658 is index 118, psalm 119, worked the same way as the psalm 23 example.
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0658)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0659)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0660)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0661)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0662)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0663)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0664)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0665)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0666)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0667)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0668)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0669)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0670)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0671)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0672)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0673)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0674)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0675)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0676)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0677)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0678)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0679)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0680)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0681)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0682)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0683)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0684)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0685)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0686)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0687)
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0688)

        ' Index 149, the last of this list, so Count is 150. The next resource, _0690, belongs to
        ' Proverbi.
        sLibriAnticoTestamentoLibriPoeticiSalmi.Add(My.Resources._0689)

        ' Index 2 in Libri Poetici.
        sLibriAnticoTestamentoLibriPoetici.Add("Proverbi")

        ' Create-or-clear for Proverbi, at position 2 in the Libri Poetici order.
        If sLibriAnticoTestamentoLibriPoeticiProverbi Is Nothing Then

            sLibriAnticoTestamentoLibriPoeticiProverbi = New ArrayList

        Else
            sLibriAnticoTestamentoLibriPoeticiProverbi.Clear()
        End If

        ' 31 entries, _0690 through _0720. The blank lines between Adds do not break the sequence.
        sLibriAnticoTestamentoLibriPoeticiProverbi.Add(My.Resources._0690)
        ' Index 1, chapter 2. The base is _0690.
        sLibriAnticoTestamentoLibriPoeticiProverbi.Add(My.Resources._0691)
        sLibriAnticoTestamentoLibriPoeticiProverbi.Add(My.Resources._0692)
        sLibriAnticoTestamentoLibriPoeticiProverbi.Add(My.Resources._0693)
        sLibriAnticoTestamentoLibriPoeticiProverbi.Add(My.Resources._0694)
        sLibriAnticoTestamentoLibriPoeticiProverbi.Add(My.Resources._0695)
        sLibriAnticoTestamentoLibriPoeticiProverbi.Add(My.Resources._0696)
        sLibriAnticoTestamentoLibriPoeticiProverbi.Add(My.Resources._0697)
        sLibriAnticoTestamentoLibriPoeticiProverbi.Add(My.Resources._0698)
        sLibriAnticoTestamentoLibriPoeticiProverbi.Add(My.Resources._0699)
        sLibriAnticoTestamentoLibriPoeticiProverbi.Add(My.Resources._0700)
        sLibriAnticoTestamentoLibriPoeticiProverbi.Add(My.Resources._0701)
        sLibriAnticoTestamentoLibriPoeticiProverbi.Add(My.Resources._0702)
        sLibriAnticoTestamentoLibriPoeticiProverbi.Add(My.Resources._0703)
        sLibriAnticoTestamentoLibriPoeticiProverbi.Add(My.Resources._0704)
        sLibriAnticoTestamentoLibriPoeticiProverbi.Add(My.Resources._0705)
        sLibriAnticoTestamentoLibriPoeticiProverbi.Add(My.Resources._0706)
        sLibriAnticoTestamentoLibriPoeticiProverbi.Add(My.Resources._0707)
        sLibriAnticoTestamentoLibriPoeticiProverbi.Add(My.Resources._0708)
        sLibriAnticoTestamentoLibriPoeticiProverbi.Add(My.Resources._0709)
        sLibriAnticoTestamentoLibriPoeticiProverbi.Add(My.Resources._0710)
        sLibriAnticoTestamentoLibriPoeticiProverbi.Add(My.Resources._0711)
        sLibriAnticoTestamentoLibriPoeticiProverbi.Add(My.Resources._0712)

        ' _0713 is index 23, chapter 24.
        sLibriAnticoTestamentoLibriPoeticiProverbi.Add(My.Resources._0713)

        sLibriAnticoTestamentoLibriPoeticiProverbi.Add(My.Resources._0714)
        sLibriAnticoTestamentoLibriPoeticiProverbi.Add(My.Resources._0715)
        sLibriAnticoTestamentoLibriPoeticiProverbi.Add(My.Resources._0716)
        sLibriAnticoTestamentoLibriPoeticiProverbi.Add(My.Resources._0717)
        sLibriAnticoTestamentoLibriPoeticiProverbi.Add(My.Resources._0718)
        sLibriAnticoTestamentoLibriPoeticiProverbi.Add(My.Resources._0719)

        ' Index 30, the last of this list, so Count is 31.
        sLibriAnticoTestamentoLibriPoeticiProverbi.Add(My.Resources._0720)


        ' Index 3 in Libri Poetici. The display text is the full two-name title and stays distinct
        ' from the field name.
        sLibriAnticoTestamentoLibriPoetici.Add("Ecclesiaste o qoelet")

        ' Create-or-clear for the list behind the name at position 3.
        If sLibriAnticoTestamentoLibriPoeticiEcclesiasteOQoelet Is Nothing Then

            sLibriAnticoTestamentoLibriPoeticiEcclesiasteOQoelet = New ArrayList

        Else
            sLibriAnticoTestamentoLibriPoeticiEcclesiasteOQoelet.Clear()
        End If

        ' 12 entries, _0721 through _0732.
        sLibriAnticoTestamentoLibriPoeticiEcclesiasteOQoelet.Add(My.Resources._0721)
        ' Index 1, chapter 2. Index i holds _0721 + i.
        sLibriAnticoTestamentoLibriPoeticiEcclesiasteOQoelet.Add(My.Resources._0722)
        sLibriAnticoTestamentoLibriPoeticiEcclesiasteOQoelet.Add(My.Resources._0723)
        sLibriAnticoTestamentoLibriPoeticiEcclesiasteOQoelet.Add(My.Resources._0724)
        sLibriAnticoTestamentoLibriPoeticiEcclesiasteOQoelet.Add(My.Resources._0725)
        sLibriAnticoTestamentoLibriPoeticiEcclesiasteOQoelet.Add(My.Resources._0726)
        sLibriAnticoTestamentoLibriPoeticiEcclesiasteOQoelet.Add(My.Resources._0727)
        sLibriAnticoTestamentoLibriPoeticiEcclesiasteOQoelet.Add(My.Resources._0728)
        sLibriAnticoTestamentoLibriPoeticiEcclesiasteOQoelet.Add(My.Resources._0729)
        sLibriAnticoTestamentoLibriPoeticiEcclesiasteOQoelet.Add(My.Resources._0730)

        sLibriAnticoTestamentoLibriPoeticiEcclesiasteOQoelet.Add(My.Resources._0731)

        ' Index 11, the last of this list, so Count is 12.
        sLibriAnticoTestamentoLibriPoeticiEcclesiasteOQoelet.Add(My.Resources._0732)


        ' Index 4 in Libri Poetici.
        sLibriAnticoTestamentoLibriPoetici.Add("Cantico dei cantici")

        ' Create-or-clear for Cantico dei cantici, at position 4.
        If sLibriAnticoTestamentoLibriPoeticiCanticoDeiCantici Is Nothing Then

            sLibriAnticoTestamentoLibriPoeticiCanticoDeiCantici = New ArrayList

        Else
            sLibriAnticoTestamentoLibriPoeticiCanticoDeiCantici.Clear()
        End If

        ' 8 entries, _0733 through _0740, so valid indexes are 0 to 7.
        sLibriAnticoTestamentoLibriPoeticiCanticoDeiCantici.Add(My.Resources._0733)
        ' Index 1, chapter 2. The base is _0733.
        sLibriAnticoTestamentoLibriPoeticiCanticoDeiCantici.Add(My.Resources._0734)
        sLibriAnticoTestamentoLibriPoeticiCanticoDeiCantici.Add(My.Resources._0735)
        sLibriAnticoTestamentoLibriPoeticiCanticoDeiCantici.Add(My.Resources._0736)
        sLibriAnticoTestamentoLibriPoeticiCanticoDeiCantici.Add(My.Resources._0737)
        sLibriAnticoTestamentoLibriPoeticiCanticoDeiCantici.Add(My.Resources._0738)
        sLibriAnticoTestamentoLibriPoeticiCanticoDeiCantici.Add(My.Resources._0739)

        ' The eighth Add, at index 7. It closes this list.
        sLibriAnticoTestamentoLibriPoeticiCanticoDeiCantici.Add(My.Resources._0740)

        ' Index 5 in Libri Poetici.
        sLibriAnticoTestamentoLibriPoetici.Add("Sapienza")

        ' Create-or-clear for Sapienza, at position 5.
        If sLibriAnticoTestamentoLibriPoeticiSapienza Is Nothing Then

            sLibriAnticoTestamentoLibriPoeticiSapienza = New ArrayList

        Else
            sLibriAnticoTestamentoLibriPoeticiSapienza.Clear()
        End If

        ' 19 entries, _0741 through _0759. Chapter 19 is index 18, _0759.
        sLibriAnticoTestamentoLibriPoeticiSapienza.Add(My.Resources._0741)
        ' Index 1, chapter 2. Index i holds _0741 + i.
        sLibriAnticoTestamentoLibriPoeticiSapienza.Add(My.Resources._0742)
        sLibriAnticoTestamentoLibriPoeticiSapienza.Add(My.Resources._0743)
        sLibriAnticoTestamentoLibriPoeticiSapienza.Add(My.Resources._0744)
        sLibriAnticoTestamentoLibriPoeticiSapienza.Add(My.Resources._0745)
        sLibriAnticoTestamentoLibriPoeticiSapienza.Add(My.Resources._0746)
        sLibriAnticoTestamentoLibriPoeticiSapienza.Add(My.Resources._0747)
        sLibriAnticoTestamentoLibriPoeticiSapienza.Add(My.Resources._0748)
        sLibriAnticoTestamentoLibriPoeticiSapienza.Add(My.Resources._0749)
        ' _0750 is index 9, chapter 10.
        sLibriAnticoTestamentoLibriPoeticiSapienza.Add(My.Resources._0750)
        sLibriAnticoTestamentoLibriPoeticiSapienza.Add(My.Resources._0751)
        sLibriAnticoTestamentoLibriPoeticiSapienza.Add(My.Resources._0752)
        sLibriAnticoTestamentoLibriPoeticiSapienza.Add(My.Resources._0753)
        sLibriAnticoTestamentoLibriPoeticiSapienza.Add(My.Resources._0754)
        sLibriAnticoTestamentoLibriPoeticiSapienza.Add(My.Resources._0755)
        sLibriAnticoTestamentoLibriPoeticiSapienza.Add(My.Resources._0756)
        sLibriAnticoTestamentoLibriPoeticiSapienza.Add(My.Resources._0757)
        sLibriAnticoTestamentoLibriPoeticiSapienza.Add(My.Resources._0758)

        sLibriAnticoTestamentoLibriPoeticiSapienza.Add(My.Resources._0759)

        ' Index 6, the last name in Libri Poetici.
        sLibriAnticoTestamentoLibriPoetici.Add("Siracide")

        ' Create-or-clear for Siracide, the last chapter list of Libri Poetici.
        If sLibriAnticoTestamentoLibriPoeticiSiracide Is Nothing Then

            sLibriAnticoTestamentoLibriPoeticiSiracide = New ArrayList

        Else
            sLibriAnticoTestamentoLibriPoeticiSiracide.Clear()
        End If

        ' 51 entries, _0760 through _0810. Chapter 51 is index 50, _0810, the last Add before
        ' Libri Profetici starts.
        sLibriAnticoTestamentoLibriPoeticiSiracide.Add(My.Resources._0760)
        ' Index 1, chapter 2. The base is _0760.
        sLibriAnticoTestamentoLibriPoeticiSiracide.Add(My.Resources._0761)
        sLibriAnticoTestamentoLibriPoeticiSiracide.Add(My.Resources._0762)
        sLibriAnticoTestamentoLibriPoeticiSiracide.Add(My.Resources._0763)
        sLibriAnticoTestamentoLibriPoeticiSiracide.Add(My.Resources._0764)
        sLibriAnticoTestamentoLibriPoeticiSiracide.Add(My.Resources._0765)
        sLibriAnticoTestamentoLibriPoeticiSiracide.Add(My.Resources._0766)
        sLibriAnticoTestamentoLibriPoeticiSiracide.Add(My.Resources._0767)
        sLibriAnticoTestamentoLibriPoeticiSiracide.Add(My.Resources._0768)

        sLibriAnticoTestamentoLibriPoeticiSiracide.Add(My.Resources._0769)

        sLibriAnticoTestamentoLibriPoeticiSiracide.Add(My.Resources._0770)
        sLibriAnticoTestamentoLibriPoeticiSiracide.Add(My.Resources._0771)
        sLibriAnticoTestamentoLibriPoeticiSiracide.Add(My.Resources._0772)
        sLibriAnticoTestamentoLibriPoeticiSiracide.Add(My.Resources._0773)
        sLibriAnticoTestamentoLibriPoeticiSiracide.Add(My.Resources._0774)
        sLibriAnticoTestamentoLibriPoeticiSiracide.Add(My.Resources._0775)

        ' _0776 is index 16, chapter 17. The blank lines in this block do not move it.
        sLibriAnticoTestamentoLibriPoeticiSiracide.Add(My.Resources._0776)

        sLibriAnticoTestamentoLibriPoeticiSiracide.Add(My.Resources._0777)
        sLibriAnticoTestamentoLibriPoeticiSiracide.Add(My.Resources._0778)
        sLibriAnticoTestamentoLibriPoeticiSiracide.Add(My.Resources._0779)
        sLibriAnticoTestamentoLibriPoeticiSiracide.Add(My.Resources._0780)
        sLibriAnticoTestamentoLibriPoeticiSiracide.Add(My.Resources._0781)
        sLibriAnticoTestamentoLibriPoeticiSiracide.Add(My.Resources._0782)
        sLibriAnticoTestamentoLibriPoeticiSiracide.Add(My.Resources._0783)
        sLibriAnticoTestamentoLibriPoeticiSiracide.Add(My.Resources._0784)
        sLibriAnticoTestamentoLibriPoeticiSiracide.Add(My.Resources._0785)

        sLibriAnticoTestamentoLibriPoeticiSiracide.Add(My.Resources._0786)

        sLibriAnticoTestamentoLibriPoeticiSiracide.Add(My.Resources._0787)
        sLibriAnticoTestamentoLibriPoeticiSiracide.Add(My.Resources._0788)
        sLibriAnticoTestamentoLibriPoeticiSiracide.Add(My.Resources._0789)
        sLibriAnticoTestamentoLibriPoeticiSiracide.Add(My.Resources._0790)
        sLibriAnticoTestamentoLibriPoeticiSiracide.Add(My.Resources._0791)
        ' _0792 is index 32, chapter 33: 792 - 760 = 32.
        sLibriAnticoTestamentoLibriPoeticiSiracide.Add(My.Resources._0792)
        sLibriAnticoTestamentoLibriPoeticiSiracide.Add(My.Resources._0793)
        sLibriAnticoTestamentoLibriPoeticiSiracide.Add(My.Resources._0794)
        sLibriAnticoTestamentoLibriPoeticiSiracide.Add(My.Resources._0795)
        sLibriAnticoTestamentoLibriPoeticiSiracide.Add(My.Resources._0796)
        sLibriAnticoTestamentoLibriPoeticiSiracide.Add(My.Resources._0797)
        sLibriAnticoTestamentoLibriPoeticiSiracide.Add(My.Resources._0798)
        sLibriAnticoTestamentoLibriPoeticiSiracide.Add(My.Resources._0799)
        sLibriAnticoTestamentoLibriPoeticiSiracide.Add(My.Resources._0800)
        sLibriAnticoTestamentoLibriPoeticiSiracide.Add(My.Resources._0801)
        sLibriAnticoTestamentoLibriPoeticiSiracide.Add(My.Resources._0802)

        sLibriAnticoTestamentoLibriPoeticiSiracide.Add(My.Resources._0803)

        sLibriAnticoTestamentoLibriPoeticiSiracide.Add(My.Resources._0804)
        sLibriAnticoTestamentoLibriPoeticiSiracide.Add(My.Resources._0805)
        sLibriAnticoTestamentoLibriPoeticiSiracide.Add(My.Resources._0806)
        sLibriAnticoTestamentoLibriPoeticiSiracide.Add(My.Resources._0807)
        sLibriAnticoTestamentoLibriPoeticiSiracide.Add(My.Resources._0808)
        ' _0809 is index 49, the second-to-last entry.
        sLibriAnticoTestamentoLibriPoeticiSiracide.Add(My.Resources._0809)

        sLibriAnticoTestamentoLibriPoeticiSiracide.Add(My.Resources._0810)

        ' Index 3, the last name in the Old Testament group list.
        sLibriAnticoTestamento.Add("Libri Profetici")

        ' Book names of Libri Profetici, eighteen in all, from Isaia at 0 to Malachia at 17.
        If sLibriAnticoTestamentoLibriProfetici Is Nothing Then

            ' Created on the first call. With eighteen names this is the largest book-name list in
            ' the method.
            sLibriAnticoTestamentoLibriProfetici = New ArrayList

        Else
            ' Clearing keeps the second pass from appending a second "Isaia" at index 18.
            sLibriAnticoTestamentoLibriProfetici.Clear()
        End If

        ' Index 0 in Libri Profetici.
        sLibriAnticoTestamentoLibriProfetici.Add("Isaia")

        ' Create-or-clear for Isaia, the first chapter list under Libri Profetici.
        If sLibriAnticoTestamentoLibriProfeticiIsaia Is Nothing Then

            sLibriAnticoTestamentoLibriProfeticiIsaia = New ArrayList

        Else
            sLibriAnticoTestamentoLibriProfeticiIsaia.Clear()
        End If

        ' 66 entries, _0811 through _0876. Chapter 40 is index 39, _0850.
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0811)
        ' Index 1, chapter 2. Index i holds _0811 + i.
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0812)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0813)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0814)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0815)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0816)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0817)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0818)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0819)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0820)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0821)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0822)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0823)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0824)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0825)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0826)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0827)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0828)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0829)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0830)
        ' _0831 is index 20, chapter 21.
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0831)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0832)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0833)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0834)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0835)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0836)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0837)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0838)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0839)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0840)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0841)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0842)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0843)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0844)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0845)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0846)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0847)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0848)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0849)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0850)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0851)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0852)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0853)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0854)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0855)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0856)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0857)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0858)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0859)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0860)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0861)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0862)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0863)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0864)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0865)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0866)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0867)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0868)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0869)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0870)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0871)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0872)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0873)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0874)
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0875)

        ' Index 65, the last of this list, so Count is 66.
        sLibriAnticoTestamentoLibriProfeticiIsaia.Add(My.Resources._0876)

        ' Index 1 in Libri Profetici.
        sLibriAnticoTestamentoLibriProfetici.Add("Geremia")

        ' Create-or-clear for Geremia, at position 1 in the Libri Profetici order.
        If sLibriAnticoTestamentoLibriProfeticiGeremia Is Nothing Then

            sLibriAnticoTestamentoLibriProfeticiGeremia = New ArrayList

        Else
            sLibriAnticoTestamentoLibriProfeticiGeremia.Clear()
        End If

        ' 52 entries, _0877 through _0928. Chapter 52 is index 51, the final Add of this block.
        sLibriAnticoTestamentoLibriProfeticiGeremia.Add(My.Resources._0877)
        ' Index 1, chapter 2. The base is _0877.
        sLibriAnticoTestamentoLibriProfeticiGeremia.Add(My.Resources._0878)
        sLibriAnticoTestamentoLibriProfeticiGeremia.Add(My.Resources._0879)
        sLibriAnticoTestamentoLibriProfeticiGeremia.Add(My.Resources._0880)
        sLibriAnticoTestamentoLibriProfeticiGeremia.Add(My.Resources._0881)
        sLibriAnticoTestamentoLibriProfeticiGeremia.Add(My.Resources._0882)
        sLibriAnticoTestamentoLibriProfeticiGeremia.Add(My.Resources._0883)

        ' _0884 is index 7, chapter 8, between two blank lines.
        sLibriAnticoTestamentoLibriProfeticiGeremia.Add(My.Resources._0884)

        sLibriAnticoTestamentoLibriProfeticiGeremia.Add(My.Resources._0885)
        sLibriAnticoTestamentoLibriProfeticiGeremia.Add(My.Resources._0886)
        sLibriAnticoTestamentoLibriProfeticiGeremia.Add(My.Resources._0887)
        sLibriAnticoTestamentoLibriProfeticiGeremia.Add(My.Resources._0888)
        sLibriAnticoTestamentoLibriProfeticiGeremia.Add(My.Resources._0889)
        sLibriAnticoTestamentoLibriProfeticiGeremia.Add(My.Resources._0890)
        sLibriAnticoTestamentoLibriProfeticiGeremia.Add(My.Resources._0891)
        sLibriAnticoTestamentoLibriProfeticiGeremia.Add(My.Resources._0892)
        sLibriAnticoTestamentoLibriProfeticiGeremia.Add(My.Resources._0893)
        sLibriAnticoTestamentoLibriProfeticiGeremia.Add(My.Resources._0894)
        sLibriAnticoTestamentoLibriProfeticiGeremia.Add(My.Resources._0895)
        sLibriAnticoTestamentoLibriProfeticiGeremia.Add(My.Resources._0896)
        sLibriAnticoTestamentoLibriProfeticiGeremia.Add(My.Resources._0897)
        sLibriAnticoTestamentoLibriProfeticiGeremia.Add(My.Resources._0898)
        sLibriAnticoTestamentoLibriProfeticiGeremia.Add(My.Resources._0899)
        sLibriAnticoTestamentoLibriProfeticiGeremia.Add(My.Resources._0900)
        sLibriAnticoTestamentoLibriProfeticiGeremia.Add(My.Resources._0901)
        sLibriAnticoTestamentoLibriProfeticiGeremia.Add(My.Resources._0902)
        sLibriAnticoTestamentoLibriProfeticiGeremia.Add(My.Resources._0903)
        sLibriAnticoTestamentoLibriProfeticiGeremia.Add(My.Resources._0904)
        sLibriAnticoTestamentoLibriProfeticiGeremia.Add(My.Resources._0905)
        sLibriAnticoTestamentoLibriProfeticiGeremia.Add(My.Resources._0906)
        sLibriAnticoTestamentoLibriProfeticiGeremia.Add(My.Resources._0907)
        ' _0908 is index 31, chapter 32: 908 - 877 = 31.
        sLibriAnticoTestamentoLibriProfeticiGeremia.Add(My.Resources._0908)
        sLibriAnticoTestamentoLibriProfeticiGeremia.Add(My.Resources._0909)
        sLibriAnticoTestamentoLibriProfeticiGeremia.Add(My.Resources._0910)
        sLibriAnticoTestamentoLibriProfeticiGeremia.Add(My.Resources._0911)
        sLibriAnticoTestamentoLibriProfeticiGeremia.Add(My.Resources._0912)
        sLibriAnticoTestamentoLibriProfeticiGeremia.Add(My.Resources._0913)
        sLibriAnticoTestamentoLibriProfeticiGeremia.Add(My.Resources._0914)
        sLibriAnticoTestamentoLibriProfeticiGeremia.Add(My.Resources._0915)
        sLibriAnticoTestamentoLibriProfeticiGeremia.Add(My.Resources._0916)
        sLibriAnticoTestamentoLibriProfeticiGeremia.Add(My.Resources._0917)
        sLibriAnticoTestamentoLibriProfeticiGeremia.Add(My.Resources._0918)
        sLibriAnticoTestamentoLibriProfeticiGeremia.Add(My.Resources._0919)
        sLibriAnticoTestamentoLibriProfeticiGeremia.Add(My.Resources._0920)
        sLibriAnticoTestamentoLibriProfeticiGeremia.Add(My.Resources._0921)
        sLibriAnticoTestamentoLibriProfeticiGeremia.Add(My.Resources._0922)
        sLibriAnticoTestamentoLibriProfeticiGeremia.Add(My.Resources._0923)
        sLibriAnticoTestamentoLibriProfeticiGeremia.Add(My.Resources._0924)
        sLibriAnticoTestamentoLibriProfeticiGeremia.Add(My.Resources._0925)
        sLibriAnticoTestamentoLibriProfeticiGeremia.Add(My.Resources._0926)
        sLibriAnticoTestamentoLibriProfeticiGeremia.Add(My.Resources._0927)

        sLibriAnticoTestamentoLibriProfeticiGeremia.Add(My.Resources._0928)

        ' Index 2 in Libri Profetici.
        sLibriAnticoTestamentoLibriProfetici.Add("Lamentazioni")

        ' Create-or-clear for Lamentazioni, at position 2.
        If sLibriAnticoTestamentoLibriProfeticiLamentazioni Is Nothing Then

            sLibriAnticoTestamentoLibriProfeticiLamentazioni = New ArrayList

        Else
            sLibriAnticoTestamentoLibriProfeticiLamentazioni.Clear()
        End If

        ' 5 entries, _0929 through _0933, so valid indexes are 0 to 4.
        sLibriAnticoTestamentoLibriProfeticiLamentazioni.Add(My.Resources._0929)
        ' Index 1, chapter 2.
        sLibriAnticoTestamentoLibriProfeticiLamentazioni.Add(My.Resources._0930)
        sLibriAnticoTestamentoLibriProfeticiLamentazioni.Add(My.Resources._0931)
        ' _0932 is index 3. One more Add follows after the blank line.
        sLibriAnticoTestamentoLibriProfeticiLamentazioni.Add(My.Resources._0932)

        sLibriAnticoTestamentoLibriProfeticiLamentazioni.Add(My.Resources._0933)


        ' Index 3 in Libri Profetici.
        sLibriAnticoTestamentoLibriProfetici.Add("Baruc")

        ' Create-or-clear for Baruc, at position 3.
        If sLibriAnticoTestamentoLibriProfeticiBaruc Is Nothing Then

            sLibriAnticoTestamentoLibriProfeticiBaruc = New ArrayList

        Else
            sLibriAnticoTestamentoLibriProfeticiBaruc.Clear()
        End If

        ' 6 entries, _0934 through _0939.
        sLibriAnticoTestamentoLibriProfeticiBaruc.Add(My.Resources._0934)
        ' Index 1, chapter 2. The base is _0934.
        sLibriAnticoTestamentoLibriProfeticiBaruc.Add(My.Resources._0935)
        sLibriAnticoTestamentoLibriProfeticiBaruc.Add(My.Resources._0936)
        sLibriAnticoTestamentoLibriProfeticiBaruc.Add(My.Resources._0937)
        sLibriAnticoTestamentoLibriProfeticiBaruc.Add(My.Resources._0938)
        ' Index 5, the last of this list, so Count is 6.
        sLibriAnticoTestamentoLibriProfeticiBaruc.Add(My.Resources._0939)

        ' Index 4 in Libri Profetici.
        sLibriAnticoTestamentoLibriProfetici.Add("Ezechiele")

        ' Create-or-clear for Ezechiele, at position 4.
        If sLibriAnticoTestamentoLibriProfeticiEzechiele Is Nothing Then

            sLibriAnticoTestamentoLibriProfeticiEzechiele = New ArrayList

        Else
            sLibriAnticoTestamentoLibriProfeticiEzechiele.Clear()
        End If

        ' 48 entries, _0940 through _0987. Chapter 37 is index 36, _0976.
        sLibriAnticoTestamentoLibriProfeticiEzechiele.Add(My.Resources._0940)
        ' Index 1, chapter 2. Index i holds _0940 + i.
        sLibriAnticoTestamentoLibriProfeticiEzechiele.Add(My.Resources._0941)

        ' Index 2, chapter 3. The blank line above it does not open a new list.
        sLibriAnticoTestamentoLibriProfeticiEzechiele.Add(My.Resources._0942)
        sLibriAnticoTestamentoLibriProfeticiEzechiele.Add(My.Resources._0943)
        sLibriAnticoTestamentoLibriProfeticiEzechiele.Add(My.Resources._0944)
        sLibriAnticoTestamentoLibriProfeticiEzechiele.Add(My.Resources._0945)
        sLibriAnticoTestamentoLibriProfeticiEzechiele.Add(My.Resources._0946)
        sLibriAnticoTestamentoLibriProfeticiEzechiele.Add(My.Resources._0947)
        sLibriAnticoTestamentoLibriProfeticiEzechiele.Add(My.Resources._0948)
        sLibriAnticoTestamentoLibriProfeticiEzechiele.Add(My.Resources._0949)
        sLibriAnticoTestamentoLibriProfeticiEzechiele.Add(My.Resources._0950)
        sLibriAnticoTestamentoLibriProfeticiEzechiele.Add(My.Resources._0951)
        sLibriAnticoTestamentoLibriProfeticiEzechiele.Add(My.Resources._0952)
        sLibriAnticoTestamentoLibriProfeticiEzechiele.Add(My.Resources._0953)
        sLibriAnticoTestamentoLibriProfeticiEzechiele.Add(My.Resources._0954)
        sLibriAnticoTestamentoLibriProfeticiEzechiele.Add(My.Resources._0955)
        sLibriAnticoTestamentoLibriProfeticiEzechiele.Add(My.Resources._0956)
        sLibriAnticoTestamentoLibriProfeticiEzechiele.Add(My.Resources._0957)
        sLibriAnticoTestamentoLibriProfeticiEzechiele.Add(My.Resources._0958)
        sLibriAnticoTestamentoLibriProfeticiEzechiele.Add(My.Resources._0959)
        sLibriAnticoTestamentoLibriProfeticiEzechiele.Add(My.Resources._0960)
        sLibriAnticoTestamentoLibriProfeticiEzechiele.Add(My.Resources._0961)
        sLibriAnticoTestamentoLibriProfeticiEzechiele.Add(My.Resources._0962)
        sLibriAnticoTestamentoLibriProfeticiEzechiele.Add(My.Resources._0963)
        sLibriAnticoTestamentoLibriProfeticiEzechiele.Add(My.Resources._0964)
        ' _0965 is index 25, chapter 26.
        sLibriAnticoTestamentoLibriProfeticiEzechiele.Add(My.Resources._0965)
        sLibriAnticoTestamentoLibriProfeticiEzechiele.Add(My.Resources._0966)
        sLibriAnticoTestamentoLibriProfeticiEzechiele.Add(My.Resources._0967)
        sLibriAnticoTestamentoLibriProfeticiEzechiele.Add(My.Resources._0968)
        sLibriAnticoTestamentoLibriProfeticiEzechiele.Add(My.Resources._0969)
        sLibriAnticoTestamentoLibriProfeticiEzechiele.Add(My.Resources._0970)
        sLibriAnticoTestamentoLibriProfeticiEzechiele.Add(My.Resources._0971)
        sLibriAnticoTestamentoLibriProfeticiEzechiele.Add(My.Resources._0972)
        sLibriAnticoTestamentoLibriProfeticiEzechiele.Add(My.Resources._0973)
        sLibriAnticoTestamentoLibriProfeticiEzechiele.Add(My.Resources._0974)
        sLibriAnticoTestamentoLibriProfeticiEzechiele.Add(My.Resources._0975)
        sLibriAnticoTestamentoLibriProfeticiEzechiele.Add(My.Resources._0976)
        sLibriAnticoTestamentoLibriProfeticiEzechiele.Add(My.Resources._0977)
        sLibriAnticoTestamentoLibriProfeticiEzechiele.Add(My.Resources._0978)
        sLibriAnticoTestamentoLibriProfeticiEzechiele.Add(My.Resources._0979)
        sLibriAnticoTestamentoLibriProfeticiEzechiele.Add(My.Resources._0980)
        sLibriAnticoTestamentoLibriProfeticiEzechiele.Add(My.Resources._0981)
        sLibriAnticoTestamentoLibriProfeticiEzechiele.Add(My.Resources._0982)
        sLibriAnticoTestamentoLibriProfeticiEzechiele.Add(My.Resources._0983)
        sLibriAnticoTestamentoLibriProfeticiEzechiele.Add(My.Resources._0984)
        sLibriAnticoTestamentoLibriProfeticiEzechiele.Add(My.Resources._0985)
        sLibriAnticoTestamentoLibriProfeticiEzechiele.Add(My.Resources._0986)
        ' Index 47, the last of this list, so Count is 48.
        sLibriAnticoTestamentoLibriProfeticiEzechiele.Add(My.Resources._0987)

        ' Index 5 in Libri Profetici.
        sLibriAnticoTestamentoLibriProfetici.Add("Daniele")

        ' Create-or-clear for Daniele, at position 5.
        If sLibriAnticoTestamentoLibriProfeticiDaniele Is Nothing Then

            sLibriAnticoTestamentoLibriProfeticiDaniele = New ArrayList

        Else
            sLibriAnticoTestamentoLibriProfeticiDaniele.Clear()
        End If

        ' 14 entries, _0988 through _1001. The resource names reach four significant digits here,
        ' with no change to the naming pattern.
        sLibriAnticoTestamentoLibriProfeticiDaniele.Add(My.Resources._0988)
        ' Index 1, chapter 2. The base is _0988.
        sLibriAnticoTestamentoLibriProfeticiDaniele.Add(My.Resources._0989)
        sLibriAnticoTestamentoLibriProfeticiDaniele.Add(My.Resources._0990)
        sLibriAnticoTestamentoLibriProfeticiDaniele.Add(My.Resources._0991)

        sLibriAnticoTestamentoLibriProfeticiDaniele.Add(My.Resources._0992)
        sLibriAnticoTestamentoLibriProfeticiDaniele.Add(My.Resources._0993)

        sLibriAnticoTestamentoLibriProfeticiDaniele.Add(My.Resources._0994)
        sLibriAnticoTestamentoLibriProfeticiDaniele.Add(My.Resources._0995)
        sLibriAnticoTestamentoLibriProfeticiDaniele.Add(My.Resources._0996)
        sLibriAnticoTestamentoLibriProfeticiDaniele.Add(My.Resources._0997)
        sLibriAnticoTestamentoLibriProfeticiDaniele.Add(My.Resources._0998)
        sLibriAnticoTestamentoLibriProfeticiDaniele.Add(My.Resources._0999)
        ' _1000 is index 12, chapter 13: 1000 - 988 = 12.
        sLibriAnticoTestamentoLibriProfeticiDaniele.Add(My.Resources._1000)
        ' Index 13, the last of this list, so Count is 14.
        sLibriAnticoTestamentoLibriProfeticiDaniele.Add(My.Resources._1001)


        ' Index 6 in Libri Profetici.
        sLibriAnticoTestamentoLibriProfetici.Add("Osea")

        ' Create-or-clear for Osea, at position 6.
        If sLibriAnticoTestamentoLibriProfeticiOsea Is Nothing Then

            sLibriAnticoTestamentoLibriProfeticiOsea = New ArrayList

        Else
            sLibriAnticoTestamentoLibriProfeticiOsea.Clear()
        End If

        ' 14 entries, _1002 through _1015.
        sLibriAnticoTestamentoLibriProfeticiOsea.Add(My.Resources._1002)
        ' Index 1, chapter 2. Index i holds _1002 + i.
        sLibriAnticoTestamentoLibriProfeticiOsea.Add(My.Resources._1003)
        sLibriAnticoTestamentoLibriProfeticiOsea.Add(My.Resources._1004)
        sLibriAnticoTestamentoLibriProfeticiOsea.Add(My.Resources._1005)
        sLibriAnticoTestamentoLibriProfeticiOsea.Add(My.Resources._1006)
        sLibriAnticoTestamentoLibriProfeticiOsea.Add(My.Resources._1007)
        sLibriAnticoTestamentoLibriProfeticiOsea.Add(My.Resources._1008)
        sLibriAnticoTestamentoLibriProfeticiOsea.Add(My.Resources._1009)
        sLibriAnticoTestamentoLibriProfeticiOsea.Add(My.Resources._1010)
        sLibriAnticoTestamentoLibriProfeticiOsea.Add(My.Resources._1011)
        sLibriAnticoTestamentoLibriProfeticiOsea.Add(My.Resources._1012)
        sLibriAnticoTestamentoLibriProfeticiOsea.Add(My.Resources._1013)
        sLibriAnticoTestamentoLibriProfeticiOsea.Add(My.Resources._1014)

        ' Index 13, so Count is 14.
        sLibriAnticoTestamentoLibriProfeticiOsea.Add(My.Resources._1015)

        ' Index 7 in Libri Profetici.
        sLibriAnticoTestamentoLibriProfetici.Add("Gioele")

        ' Create-or-clear for Gioele, at position 7.
        If sLibriAnticoTestamentoLibriProfeticiGioele Is Nothing Then

            sLibriAnticoTestamentoLibriProfeticiGioele = New ArrayList

        Else
            sLibriAnticoTestamentoLibriProfeticiGioele.Clear()
        End If

        ' 4 entries, _1016 through _1019.
        sLibriAnticoTestamentoLibriProfeticiGioele.Add(My.Resources._1016)
        ' Index 1, chapter 2.
        sLibriAnticoTestamentoLibriProfeticiGioele.Add(My.Resources._1017)
        sLibriAnticoTestamentoLibriProfeticiGioele.Add(My.Resources._1018)
        ' Index 3, the last of this list, so Count is 4.
        sLibriAnticoTestamentoLibriProfeticiGioele.Add(My.Resources._1019)

        ' Index 8 in Libri Profetici.
        sLibriAnticoTestamentoLibriProfetici.Add("Amos")

        ' Create-or-clear for Amos, at position 8.
        If sLibriAnticoTestamentoLibriProfeticiAmos Is Nothing Then

            sLibriAnticoTestamentoLibriProfeticiAmos = New ArrayList

        Else
            sLibriAnticoTestamentoLibriProfeticiAmos.Clear()
        End If

        ' 9 entries, _1020 through _1028. Chapter 9 is index 8.
        sLibriAnticoTestamentoLibriProfeticiAmos.Add(My.Resources._1020)
        ' Index 1, chapter 2. The base is _1020.
        sLibriAnticoTestamentoLibriProfeticiAmos.Add(My.Resources._1021)
        sLibriAnticoTestamentoLibriProfeticiAmos.Add(My.Resources._1022)
        sLibriAnticoTestamentoLibriProfeticiAmos.Add(My.Resources._1023)

        ' _1024 is index 4, chapter 5.
        sLibriAnticoTestamentoLibriProfeticiAmos.Add(My.Resources._1024)
        sLibriAnticoTestamentoLibriProfeticiAmos.Add(My.Resources._1025)
        sLibriAnticoTestamentoLibriProfeticiAmos.Add(My.Resources._1026)
        sLibriAnticoTestamentoLibriProfeticiAmos.Add(My.Resources._1027)
        sLibriAnticoTestamentoLibriProfeticiAmos.Add(My.Resources._1028)

        ' Index 9 in Libri Profetici.
        sLibriAnticoTestamentoLibriProfetici.Add("Abdia")

        ' This book still gets a list of its own, even though it holds a single text. Every book
        ' then has the same shape, and a caller never has to special-case a book.
        If sLibriAnticoTestamentoLibriProfeticiAbdia Is Nothing Then

            ' On the first call this one-entry list is created like the long ones.
            sLibriAnticoTestamentoLibriProfeticiAbdia = New ArrayList

        Else
            ' Clearing still matters for a single entry. Without it the list would hold two texts
            ' after a second call.
            sLibriAnticoTestamentoLibriProfeticiAbdia.Clear()
        End If

        ' The only entry, so 0 is the only valid index.
        sLibriAnticoTestamentoLibriProfeticiAbdia.Add(My.Resources._1029)


        ' Index 10 in Libri Profetici.
        sLibriAnticoTestamentoLibriProfetici.Add("Giona")

        ' Create-or-clear for Giona, at position 10.
        If sLibriAnticoTestamentoLibriProfeticiGiona Is Nothing Then

            sLibriAnticoTestamentoLibriProfeticiGiona = New ArrayList

        Else
            sLibriAnticoTestamentoLibriProfeticiGiona.Clear()
        End If

        ' 4 entries, _1030 through _1033.
        sLibriAnticoTestamentoLibriProfeticiGiona.Add(My.Resources._1030)
        ' Index 1, chapter 2. The base is _1030.
        sLibriAnticoTestamentoLibriProfeticiGiona.Add(My.Resources._1031)
        sLibriAnticoTestamentoLibriProfeticiGiona.Add(My.Resources._1032)
        ' Index 3, so Count is 4.
        sLibriAnticoTestamentoLibriProfeticiGiona.Add(My.Resources._1033)

        ' Index 11 in Libri Profetici.
        sLibriAnticoTestamentoLibriProfetici.Add("Michea")

        ' Create-or-clear for Michea, at position 11.
        If sLibriAnticoTestamentoLibriProfeticiMichea Is Nothing Then

            sLibriAnticoTestamentoLibriProfeticiMichea = New ArrayList

        Else
            sLibriAnticoTestamentoLibriProfeticiMichea.Clear()
        End If

        ' 6 entries, _1034 through _1039. This first one is index 0, chapter 1.
        sLibriAnticoTestamentoLibriProfeticiMichea.Add(My.Resources._1034)
        sLibriAnticoTestamentoLibriProfeticiMichea.Add(My.Resources._1035)
        sLibriAnticoTestamentoLibriProfeticiMichea.Add(My.Resources._1036)
        sLibriAnticoTestamentoLibriProfeticiMichea.Add(My.Resources._1037)
        sLibriAnticoTestamentoLibriProfeticiMichea.Add(My.Resources._1038)

        ' _1039 is index 5, the last of this list.
        sLibriAnticoTestamentoLibriProfeticiMichea.Add(My.Resources._1039)


        ' Index 12 in Libri Profetici.
        sLibriAnticoTestamentoLibriProfetici.Add("Nahum")

        ' Create-or-clear for Nahum, at position 12.
        If sLibriAnticoTestamentoLibriProfeticiNahum Is Nothing Then

            sLibriAnticoTestamentoLibriProfeticiNahum = New ArrayList

        Else
            sLibriAnticoTestamentoLibriProfeticiNahum.Clear()
        End If

        ' 4 entries, _1040 through _1043. This first one is index 0.
        sLibriAnticoTestamentoLibriProfeticiNahum.Add(My.Resources._1040)
        sLibriAnticoTestamentoLibriProfeticiNahum.Add(My.Resources._1041)
        sLibriAnticoTestamentoLibriProfeticiNahum.Add(My.Resources._1042)
        ' Index 3, so Count is 4.
        sLibriAnticoTestamentoLibriProfeticiNahum.Add(My.Resources._1043)

        ' Index 13 in Libri Profetici.
        sLibriAnticoTestamentoLibriProfetici.Add("Abacuc")

        ' Create-or-clear for Abacuc, at position 13.
        If sLibriAnticoTestamentoLibriProfeticiAbacuc Is Nothing Then

            sLibriAnticoTestamentoLibriProfeticiAbacuc = New ArrayList

        Else
            sLibriAnticoTestamentoLibriProfeticiAbacuc.Clear()
        End If

        ' 3 entries, _1044 through _1046.
        sLibriAnticoTestamentoLibriProfeticiAbacuc.Add(My.Resources._1044)
        sLibriAnticoTestamentoLibriProfeticiAbacuc.Add(My.Resources._1045)
        ' Index 2, the last of this list.
        sLibriAnticoTestamentoLibriProfeticiAbacuc.Add(My.Resources._1046)

        ' Index 14 in Libri Profetici.
        sLibriAnticoTestamentoLibriProfetici.Add("Sofonia")

        ' Create-or-clear for Sofonia, at position 14.
        If sLibriAnticoTestamentoLibriProfeticiSofonia Is Nothing Then

            sLibriAnticoTestamentoLibriProfeticiSofonia = New ArrayList

        Else
            sLibriAnticoTestamentoLibriProfeticiSofonia.Clear()
        End If

        ' 3 entries, _1047 through _1049.
        sLibriAnticoTestamentoLibriProfeticiSofonia.Add(My.Resources._1047)
        sLibriAnticoTestamentoLibriProfeticiSofonia.Add(My.Resources._1048)
        ' Index 2, so Count is 3.
        sLibriAnticoTestamentoLibriProfeticiSofonia.Add(My.Resources._1049)

        ' Index 15 in Libri Profetici.
        sLibriAnticoTestamentoLibriProfetici.Add("Aggeo")

        ' Create-or-clear for Aggeo, at position 15.
        If sLibriAnticoTestamentoLibriProfeticiAggeo Is Nothing Then

            sLibriAnticoTestamentoLibriProfeticiAggeo = New ArrayList

        Else
            sLibriAnticoTestamentoLibriProfeticiAggeo.Clear()
        End If

        ' 2 entries, _1050 and _1051.
        sLibriAnticoTestamentoLibriProfeticiAggeo.Add(My.Resources._1050)
        ' Index 1 and the last Add here, so valid indexes are 0 and 1.
        sLibriAnticoTestamentoLibriProfeticiAggeo.Add(My.Resources._1051)

        ' Index 16 in Libri Profetici.
        sLibriAnticoTestamentoLibriProfetici.Add("Zaccaria")

        ' Create-or-clear for Zaccaria, at position 16.
        If sLibriAnticoTestamentoLibriProfeticiZaccaria Is Nothing Then

            sLibriAnticoTestamentoLibriProfeticiZaccaria = New ArrayList

        Else
            sLibriAnticoTestamentoLibriProfeticiZaccaria.Clear()
        End If

        ' 14 entries, _1052 through _1065. Chapter 9 is index 8, _1060.
        sLibriAnticoTestamentoLibriProfeticiZaccaria.Add(My.Resources._1052)
        ' Index 1, chapter 2. Index i holds _1052 + i.
        sLibriAnticoTestamentoLibriProfeticiZaccaria.Add(My.Resources._1053)
        sLibriAnticoTestamentoLibriProfeticiZaccaria.Add(My.Resources._1054)
        sLibriAnticoTestamentoLibriProfeticiZaccaria.Add(My.Resources._1055)
        sLibriAnticoTestamentoLibriProfeticiZaccaria.Add(My.Resources._1056)
        sLibriAnticoTestamentoLibriProfeticiZaccaria.Add(My.Resources._1057)
        sLibriAnticoTestamentoLibriProfeticiZaccaria.Add(My.Resources._1058)
        sLibriAnticoTestamentoLibriProfeticiZaccaria.Add(My.Resources._1059)

        sLibriAnticoTestamentoLibriProfeticiZaccaria.Add(My.Resources._1060)

        sLibriAnticoTestamentoLibriProfeticiZaccaria.Add(My.Resources._1061)
        sLibriAnticoTestamentoLibriProfeticiZaccaria.Add(My.Resources._1062)
        sLibriAnticoTestamentoLibriProfeticiZaccaria.Add(My.Resources._1063)
        sLibriAnticoTestamentoLibriProfeticiZaccaria.Add(My.Resources._1064)
        ' Index 13, the last of this list, so Count is 14.
        sLibriAnticoTestamentoLibriProfeticiZaccaria.Add(My.Resources._1065)

        ' Index 17, the last name in Libri Profetici.
        sLibriAnticoTestamentoLibriProfetici.Add("Malachia")

        ' Create-or-clear for Malachia, the last book name in the Old Testament section.
        If sLibriAnticoTestamentoLibriProfeticiMalachia Is Nothing Then

            sLibriAnticoTestamentoLibriProfeticiMalachia = New ArrayList

        Else
            sLibriAnticoTestamentoLibriProfeticiMalachia.Clear()
        End If

        ' 3 entries, _1066 through _1068. This is the last Old Testament list; the New Testament
        ' picks up the numbering at _1069.
        sLibriAnticoTestamentoLibriProfeticiMalachia.Add(My.Resources._1066)
        sLibriAnticoTestamentoLibriProfeticiMalachia.Add(My.Resources._1067)
        ' Index 2 and the end of the Old Testament section. Up to the next Add on the testament
        ' list, that list still holds only one name.
        sLibriAnticoTestamentoLibriProfeticiMalachia.Add(My.Resources._1068)

        '##########################################
        '#          NUOVO TESTAMENTO
        '##########################################

        sTestamenti.Add("Nuovo Testamento")

        ' The "Nuovo Testamento" name has just been added at index 1 of the testament list. From
        ' here the same create-or-clear rule applies to the New Testament lists.
        If sLibriNuovoTestamento Is Nothing Then

            ' If any My.Resources read above throws, execution never reaches this point. The lists
            ' already refilled keep their new contents, while this and every later list keep
            ' whatever the previous call left in them.
            sLibriNuovoTestamento = New ArrayList

        Else
            ' Clear leaves the nine New Testament group names to be added again from index 0, the
            ' same as on the first call.
            sLibriNuovoTestamento.Clear()
        End If

        ' Index 0 in the New Testament group list. The order below is Vangeli 0, Atti degli
        ' apostoli 1, Lettere di Paolo 2, Lettera agli ebrei 3, Lettera di Giacomo 4, Lettere di
        ' Pietro 5, Lettere di Giovanni 6, Lettera di Giuda 7, Apocalisse 8.
        sLibriNuovoTestamento.Add("Vangeli")

        ' Book names of the Vangeli group, four in all: Matteo 0, Marco 1, Luca 2, Giovanni 3.
        If sLibriNuovoTestamentoVangeli Is Nothing Then

            ' Created on the first call. It receives four names, each right before its own chapter
            ' block.
            sLibriNuovoTestamentoVangeli = New ArrayList

        Else
            ' Without the Clear, a second pass would put another "Vangelo secondo Matteo" at index
            ' 4.
            sLibriNuovoTestamentoVangeli.Clear()
        End If

        ' Index 0 in Vangeli.
        sLibriNuovoTestamentoVangeli.Add("Vangelo secondo Matteo")

        ' Create-or-clear for the first chapter list of the New Testament.
        If sLibriNuovoTestamentoVangeliVangeloSecondoMatteo Is Nothing Then

            sLibriNuovoTestamentoVangeliVangeloSecondoMatteo = New ArrayList

        Else
            sLibriNuovoTestamentoVangeliVangeloSecondoMatteo.Clear()
        End If
        ' 28 entries, _1069 through _1096. Chapter 5 is index 4, _1073.
        sLibriNuovoTestamentoVangeliVangeloSecondoMatteo.Add(My.Resources._1069)
        ' Index 1, chapter 2. Index i holds _1069 + i.
        sLibriNuovoTestamentoVangeliVangeloSecondoMatteo.Add(My.Resources._1070)
        sLibriNuovoTestamentoVangeliVangeloSecondoMatteo.Add(My.Resources._1071)
        sLibriNuovoTestamentoVangeliVangeloSecondoMatteo.Add(My.Resources._1072)
        sLibriNuovoTestamentoVangeliVangeloSecondoMatteo.Add(My.Resources._1073)
        sLibriNuovoTestamentoVangeliVangeloSecondoMatteo.Add(My.Resources._1074)
        sLibriNuovoTestamentoVangeliVangeloSecondoMatteo.Add(My.Resources._1075)
        sLibriNuovoTestamentoVangeliVangeloSecondoMatteo.Add(My.Resources._1076)
        sLibriNuovoTestamentoVangeliVangeloSecondoMatteo.Add(My.Resources._1077)
        sLibriNuovoTestamentoVangeliVangeloSecondoMatteo.Add(My.Resources._1078)
        sLibriNuovoTestamentoVangeliVangeloSecondoMatteo.Add(My.Resources._1079)
        sLibriNuovoTestamentoVangeliVangeloSecondoMatteo.Add(My.Resources._1080)
        sLibriNuovoTestamentoVangeliVangeloSecondoMatteo.Add(My.Resources._1081)
        ' _1082 is index 13, chapter 14: 1082 - 1069 = 13.
        sLibriNuovoTestamentoVangeliVangeloSecondoMatteo.Add(My.Resources._1082)
        sLibriNuovoTestamentoVangeliVangeloSecondoMatteo.Add(My.Resources._1083)
        sLibriNuovoTestamentoVangeliVangeloSecondoMatteo.Add(My.Resources._1084)
        sLibriNuovoTestamentoVangeliVangeloSecondoMatteo.Add(My.Resources._1085)
        sLibriNuovoTestamentoVangeliVangeloSecondoMatteo.Add(My.Resources._1086)
        sLibriNuovoTestamentoVangeliVangeloSecondoMatteo.Add(My.Resources._1087)
        sLibriNuovoTestamentoVangeliVangeloSecondoMatteo.Add(My.Resources._1088)
        sLibriNuovoTestamentoVangeliVangeloSecondoMatteo.Add(My.Resources._1089)
        sLibriNuovoTestamentoVangeliVangeloSecondoMatteo.Add(My.Resources._1090)
        sLibriNuovoTestamentoVangeliVangeloSecondoMatteo.Add(My.Resources._1091)
        sLibriNuovoTestamentoVangeliVangeloSecondoMatteo.Add(My.Resources._1092)
        sLibriNuovoTestamentoVangeliVangeloSecondoMatteo.Add(My.Resources._1093)
        sLibriNuovoTestamentoVangeliVangeloSecondoMatteo.Add(My.Resources._1094)
        sLibriNuovoTestamentoVangeliVangeloSecondoMatteo.Add(My.Resources._1095)

        ' Index 27, the last of this list, so Count is 28.
        sLibriNuovoTestamentoVangeliVangeloSecondoMatteo.Add(My.Resources._1096)

        ' Index 1 in Vangeli.
        sLibriNuovoTestamentoVangeli.Add("Vangelo secondo Marco")

        ' Create-or-clear for the Marco chapters, at position 1 in Vangeli.
        If sLibriNuovoTestamentoVangeliVangeloSecondoMarco Is Nothing Then

            sLibriNuovoTestamentoVangeliVangeloSecondoMarco = New ArrayList

        Else
            sLibriNuovoTestamentoVangeliVangeloSecondoMarco.Clear()
        End If
        ' 16 entries, _1097 through _1112.
        sLibriNuovoTestamentoVangeliVangeloSecondoMarco.Add(My.Resources._1097)
        ' Index 1, chapter 2. The base is _1097.
        sLibriNuovoTestamentoVangeliVangeloSecondoMarco.Add(My.Resources._1098)
        sLibriNuovoTestamentoVangeliVangeloSecondoMarco.Add(My.Resources._1099)
        sLibriNuovoTestamentoVangeliVangeloSecondoMarco.Add(My.Resources._1100)
        sLibriNuovoTestamentoVangeliVangeloSecondoMarco.Add(My.Resources._1101)
        sLibriNuovoTestamentoVangeliVangeloSecondoMarco.Add(My.Resources._1102)
        sLibriNuovoTestamentoVangeliVangeloSecondoMarco.Add(My.Resources._1103)
        sLibriNuovoTestamentoVangeliVangeloSecondoMarco.Add(My.Resources._1104)
        sLibriNuovoTestamentoVangeliVangeloSecondoMarco.Add(My.Resources._1105)
        sLibriNuovoTestamentoVangeliVangeloSecondoMarco.Add(My.Resources._1106)
        sLibriNuovoTestamentoVangeliVangeloSecondoMarco.Add(My.Resources._1107)
        sLibriNuovoTestamentoVangeliVangeloSecondoMarco.Add(My.Resources._1108)
        sLibriNuovoTestamentoVangeliVangeloSecondoMarco.Add(My.Resources._1109)
        sLibriNuovoTestamentoVangeliVangeloSecondoMarco.Add(My.Resources._1110)
        sLibriNuovoTestamentoVangeliVangeloSecondoMarco.Add(My.Resources._1111)
        ' Index 15, so Count is 16.
        sLibriNuovoTestamentoVangeliVangeloSecondoMarco.Add(My.Resources._1112)

        ' Index 2 in Vangeli.
        sLibriNuovoTestamentoVangeli.Add("Vangelo secondo Luca")

        ' Create-or-clear for the Luca chapters, at position 2.
        If sLibriNuovoTestamentoVangeliVangeloSecondoLuca Is Nothing Then

            sLibriNuovoTestamentoVangeliVangeloSecondoLuca = New ArrayList

        Else
            sLibriNuovoTestamentoVangeliVangeloSecondoLuca.Clear()
        End If
        ' 24 entries, _1113 through _1136. The blank lines split the run visually, but the indexes
        ' stay contiguous from 0 to 23.
        sLibriNuovoTestamentoVangeliVangeloSecondoLuca.Add(My.Resources._1113)
        ' Index 1, chapter 2. Index i holds _1113 + i.
        sLibriNuovoTestamentoVangeliVangeloSecondoLuca.Add(My.Resources._1114)
        sLibriNuovoTestamentoVangeliVangeloSecondoLuca.Add(My.Resources._1115)
        sLibriNuovoTestamentoVangeliVangeloSecondoLuca.Add(My.Resources._1116)
        sLibriNuovoTestamentoVangeliVangeloSecondoLuca.Add(My.Resources._1117)
        sLibriNuovoTestamentoVangeliVangeloSecondoLuca.Add(My.Resources._1118)
        sLibriNuovoTestamentoVangeliVangeloSecondoLuca.Add(My.Resources._1119)
        sLibriNuovoTestamentoVangeliVangeloSecondoLuca.Add(My.Resources._1120)
        sLibriNuovoTestamentoVangeliVangeloSecondoLuca.Add(My.Resources._1121)
        sLibriNuovoTestamentoVangeliVangeloSecondoLuca.Add(My.Resources._1122)
        sLibriNuovoTestamentoVangeliVangeloSecondoLuca.Add(My.Resources._1123)
        sLibriNuovoTestamentoVangeliVangeloSecondoLuca.Add(My.Resources._1124)
        sLibriNuovoTestamentoVangeliVangeloSecondoLuca.Add(My.Resources._1125)
        sLibriNuovoTestamentoVangeliVangeloSecondoLuca.Add(My.Resources._1126)
        sLibriNuovoTestamentoVangeliVangeloSecondoLuca.Add(My.Resources._1127)
        sLibriNuovoTestamentoVangeliVangeloSecondoLuca.Add(My.Resources._1128)

        ' _1129 is index 16, chapter 17.
        sLibriNuovoTestamentoVangeliVangeloSecondoLuca.Add(My.Resources._1129)

        sLibriNuovoTestamentoVangeliVangeloSecondoLuca.Add(My.Resources._1130)
        sLibriNuovoTestamentoVangeliVangeloSecondoLuca.Add(My.Resources._1131)

        sLibriNuovoTestamentoVangeliVangeloSecondoLuca.Add(My.Resources._1132)
        sLibriNuovoTestamentoVangeliVangeloSecondoLuca.Add(My.Resources._1133)
        sLibriNuovoTestamentoVangeliVangeloSecondoLuca.Add(My.Resources._1134)
        sLibriNuovoTestamentoVangeliVangeloSecondoLuca.Add(My.Resources._1135)
        ' Index 23, the last of this list.
        sLibriNuovoTestamentoVangeliVangeloSecondoLuca.Add(My.Resources._1136)

        ' Index 3, the last name in Vangeli.
        sLibriNuovoTestamentoVangeli.Add("Vangelo secondo Giovanni")

        ' Create-or-clear for the Giovanni chapters, the last list under Vangeli.
        If sLibriNuovoTestamentoVangeliVangeloSecondoGiovanni Is Nothing Then

            sLibriNuovoTestamentoVangeliVangeloSecondoGiovanni = New ArrayList

        Else
            sLibriNuovoTestamentoVangeliVangeloSecondoGiovanni.Clear()
        End If
        ' 21 entries, _1137 through _1157. Chapter 21 is index 20.
        sLibriNuovoTestamentoVangeliVangeloSecondoGiovanni.Add(My.Resources._1137)
        ' Index 1, chapter 2. The base is _1137.
        sLibriNuovoTestamentoVangeliVangeloSecondoGiovanni.Add(My.Resources._1138)
        sLibriNuovoTestamentoVangeliVangeloSecondoGiovanni.Add(My.Resources._1139)
        sLibriNuovoTestamentoVangeliVangeloSecondoGiovanni.Add(My.Resources._1140)
        sLibriNuovoTestamentoVangeliVangeloSecondoGiovanni.Add(My.Resources._1141)
        sLibriNuovoTestamentoVangeliVangeloSecondoGiovanni.Add(My.Resources._1142)
        sLibriNuovoTestamentoVangeliVangeloSecondoGiovanni.Add(My.Resources._1143)
        sLibriNuovoTestamentoVangeliVangeloSecondoGiovanni.Add(My.Resources._1144)
        sLibriNuovoTestamentoVangeliVangeloSecondoGiovanni.Add(My.Resources._1145)
        sLibriNuovoTestamentoVangeliVangeloSecondoGiovanni.Add(My.Resources._1146)
        sLibriNuovoTestamentoVangeliVangeloSecondoGiovanni.Add(My.Resources._1147)
        sLibriNuovoTestamentoVangeliVangeloSecondoGiovanni.Add(My.Resources._1148)
        sLibriNuovoTestamentoVangeliVangeloSecondoGiovanni.Add(My.Resources._1149)
        sLibriNuovoTestamentoVangeliVangeloSecondoGiovanni.Add(My.Resources._1150)
        sLibriNuovoTestamentoVangeliVangeloSecondoGiovanni.Add(My.Resources._1151)

        ' _1152 is index 15, chapter 16.
        sLibriNuovoTestamentoVangeliVangeloSecondoGiovanni.Add(My.Resources._1152)

        sLibriNuovoTestamentoVangeliVangeloSecondoGiovanni.Add(My.Resources._1153)
        sLibriNuovoTestamentoVangeliVangeloSecondoGiovanni.Add(My.Resources._1154)
        sLibriNuovoTestamentoVangeliVangeloSecondoGiovanni.Add(My.Resources._1155)
        sLibriNuovoTestamentoVangeliVangeloSecondoGiovanni.Add(My.Resources._1156)
        sLibriNuovoTestamentoVangeliVangeloSecondoGiovanni.Add(My.Resources._1157)

        ' Index 1 in the New Testament group list. A single book stands as its own group here.
        sLibriNuovoTestamento.Add("Atti degli apostoli")

        ' The middle level for a single-book group holds one name, so this book keeps the same
        ' depth as books inside multi-book groups: testament, group, book, chapters.
        If sLibriNuovoTestamentoAttiDegliApostoli Is Nothing Then

            ' Created on the first call. This name list never grows past one entry.
            sLibriNuovoTestamentoAttiDegliApostoli = New ArrayList

        Else
            ' Clear keeps the single name at index 0 on every call instead of letting copies pile
            ' up.
            sLibriNuovoTestamentoAttiDegliApostoli.Clear()
        End If

        ' The only name in this group, at index 0. Its chapter list is the one that follows.
        sLibriNuovoTestamentoAttiDegliApostoli.Add("Atti degli apostoli - Capitoli")

        ' The chapter list for the single book in this group. It follows the same create-or-clear
        ' rule as the rest.
        If sLibriNuovoTestamentoAttiDegliApostoliCapitoli Is Nothing Then

            ' Create-or-clear for the chapters of the one book in this group.
            sLibriNuovoTestamentoAttiDegliApostoliCapitoli = New ArrayList


        Else
            ' After this Clear, Count is 0 until the 28 Adds below run.
            sLibriNuovoTestamentoAttiDegliApostoliCapitoli.Clear()
        End If


        ' 28 entries, _1158 through _1185. Chapter 6 is index 5, _1163.
        sLibriNuovoTestamentoAttiDegliApostoliCapitoli.Add(My.Resources._1158)
        ' Index 1, chapter 2. Index i holds _1158 + i.
        sLibriNuovoTestamentoAttiDegliApostoliCapitoli.Add(My.Resources._1159)
        sLibriNuovoTestamentoAttiDegliApostoliCapitoli.Add(My.Resources._1160)
        sLibriNuovoTestamentoAttiDegliApostoliCapitoli.Add(My.Resources._1161)
        sLibriNuovoTestamentoAttiDegliApostoliCapitoli.Add(My.Resources._1162)

        sLibriNuovoTestamentoAttiDegliApostoliCapitoli.Add(My.Resources._1163)

        sLibriNuovoTestamentoAttiDegliApostoliCapitoli.Add(My.Resources._1164)
        sLibriNuovoTestamentoAttiDegliApostoliCapitoli.Add(My.Resources._1165)
        sLibriNuovoTestamentoAttiDegliApostoliCapitoli.Add(My.Resources._1166)
        sLibriNuovoTestamentoAttiDegliApostoliCapitoli.Add(My.Resources._1167)
        sLibriNuovoTestamentoAttiDegliApostoliCapitoli.Add(My.Resources._1168)
        sLibriNuovoTestamentoAttiDegliApostoliCapitoli.Add(My.Resources._1169)
        sLibriNuovoTestamentoAttiDegliApostoliCapitoli.Add(My.Resources._1170)
        sLibriNuovoTestamentoAttiDegliApostoliCapitoli.Add(My.Resources._1171)
        sLibriNuovoTestamentoAttiDegliApostoliCapitoli.Add(My.Resources._1172)
        sLibriNuovoTestamentoAttiDegliApostoliCapitoli.Add(My.Resources._1173)
        sLibriNuovoTestamentoAttiDegliApostoliCapitoli.Add(My.Resources._1174)
        sLibriNuovoTestamentoAttiDegliApostoliCapitoli.Add(My.Resources._1175)
        sLibriNuovoTestamentoAttiDegliApostoliCapitoli.Add(My.Resources._1176)
        sLibriNuovoTestamentoAttiDegliApostoliCapitoli.Add(My.Resources._1177)
        sLibriNuovoTestamentoAttiDegliApostoliCapitoli.Add(My.Resources._1178)
        sLibriNuovoTestamentoAttiDegliApostoliCapitoli.Add(My.Resources._1179)
        sLibriNuovoTestamentoAttiDegliApostoliCapitoli.Add(My.Resources._1180)
        sLibriNuovoTestamentoAttiDegliApostoliCapitoli.Add(My.Resources._1181)
        sLibriNuovoTestamentoAttiDegliApostoliCapitoli.Add(My.Resources._1182)
        sLibriNuovoTestamentoAttiDegliApostoliCapitoli.Add(My.Resources._1183)
        sLibriNuovoTestamentoAttiDegliApostoliCapitoli.Add(My.Resources._1184)
        ' Index 27, the last of this list, so Count is 28.
        sLibriNuovoTestamentoAttiDegliApostoliCapitoli.Add(My.Resources._1185)


        ' Index 2 in the New Testament group list.
        sLibriNuovoTestamento.Add("Lettere di Paolo")

        ' Book names of Lettere di Paolo, thirteen in all, from Lettera ai romani at 0 to Lettera
        ' a Filemone at 12.
        If sLibriNuovoTestamentoLettereDiPaolo Is Nothing Then

            ' Created on the first call. Its thirteen names are added one at a time, each before
            ' its own chapter list.
            sLibriNuovoTestamentoLettereDiPaolo = New ArrayList

        Else
            ' Without this Clear, a second pass would start its names at index 13.
            sLibriNuovoTestamentoLettereDiPaolo.Clear()
        End If

        ' Index 0 in Lettere di Paolo.
        sLibriNuovoTestamentoLettereDiPaolo.Add("Lettera ai romani")

        ' Create-or-clear for the first chapter list under Lettere di Paolo.
        If sLibriNuovoTestamentoLettereDiPaoloLetteraAiRomani Is Nothing Then

            sLibriNuovoTestamentoLettereDiPaoloLetteraAiRomani = New ArrayList

        Else
            sLibriNuovoTestamentoLettereDiPaoloLetteraAiRomani.Clear()
        End If

        ' 16 entries, _1186 through _1201. Chapter 16 is index 15, after the blank line.
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiRomani.Add(My.Resources._1186)
        ' Index 1, chapter 2. The base is _1186.
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiRomani.Add(My.Resources._1187)
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiRomani.Add(My.Resources._1188)
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiRomani.Add(My.Resources._1189)
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiRomani.Add(My.Resources._1190)
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiRomani.Add(My.Resources._1191)
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiRomani.Add(My.Resources._1192)
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiRomani.Add(My.Resources._1193)
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiRomani.Add(My.Resources._1194)
        ' _1195 is index 9, chapter 10.
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiRomani.Add(My.Resources._1195)
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiRomani.Add(My.Resources._1196)
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiRomani.Add(My.Resources._1197)
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiRomani.Add(My.Resources._1198)
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiRomani.Add(My.Resources._1199)
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiRomani.Add(My.Resources._1200)

        sLibriNuovoTestamentoLettereDiPaoloLetteraAiRomani.Add(My.Resources._1201)


        ' Index 1 in Lettere di Paolo.
        sLibriNuovoTestamentoLettereDiPaolo.Add("Prima lettera ai Corinzi")

        ' Create-or-clear for the first letter to the Corinzi, at position 1.
        If sLibriNuovoTestamentoLettereDiPaoloLetteraAiCorinzi1 Is Nothing Then

            sLibriNuovoTestamentoLettereDiPaoloLetteraAiCorinzi1 = New ArrayList

        Else
            sLibriNuovoTestamentoLettereDiPaoloLetteraAiCorinzi1.Clear()
        End If

        ' 16 entries, _1202 through _1217.
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiCorinzi1.Add(My.Resources._1202)
        ' Index 1, chapter 2. Index i holds _1202 + i.
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiCorinzi1.Add(My.Resources._1203)
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiCorinzi1.Add(My.Resources._1204)
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiCorinzi1.Add(My.Resources._1205)
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiCorinzi1.Add(My.Resources._1206)
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiCorinzi1.Add(My.Resources._1207)
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiCorinzi1.Add(My.Resources._1208)
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiCorinzi1.Add(My.Resources._1209)
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiCorinzi1.Add(My.Resources._1210)
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiCorinzi1.Add(My.Resources._1211)
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiCorinzi1.Add(My.Resources._1212)
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiCorinzi1.Add(My.Resources._1213)
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiCorinzi1.Add(My.Resources._1214)
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiCorinzi1.Add(My.Resources._1215)
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiCorinzi1.Add(My.Resources._1216)

        ' Index 15, the last of this list, so Count is 16.
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiCorinzi1.Add(My.Resources._1217)


        ' Index 2 in Lettere di Paolo.
        sLibriNuovoTestamentoLettereDiPaolo.Add("Seconda lettera ai Corinzi")

        ' Create-or-clear for the second letter to the Corinzi, at position 2.
        If sLibriNuovoTestamentoLettereDiPaoloLetteraAiCorinzi2 Is Nothing Then

            sLibriNuovoTestamentoLettereDiPaoloLetteraAiCorinzi2 = New ArrayList

        Else
            sLibriNuovoTestamentoLettereDiPaoloLetteraAiCorinzi2.Clear()
        End If

        ' 13 entries, _1218 through _1230.
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiCorinzi2.Add(My.Resources._1218)
        ' Index 1, chapter 2. The base is _1218.
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiCorinzi2.Add(My.Resources._1219)
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiCorinzi2.Add(My.Resources._1220)
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiCorinzi2.Add(My.Resources._1221)
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiCorinzi2.Add(My.Resources._1222)
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiCorinzi2.Add(My.Resources._1223)
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiCorinzi2.Add(My.Resources._1224)
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiCorinzi2.Add(My.Resources._1225)
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiCorinzi2.Add(My.Resources._1226)
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiCorinzi2.Add(My.Resources._1227)
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiCorinzi2.Add(My.Resources._1228)
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiCorinzi2.Add(My.Resources._1229)

        ' Index 12, so Count is 13.
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiCorinzi2.Add(My.Resources._1230)

        ' Index 3 in Lettere di Paolo.
        sLibriNuovoTestamentoLettereDiPaolo.Add("Lettera ai galati")

        ' Create-or-clear for Galati, at position 3.
        If sLibriNuovoTestamentoLettereDiPaoloLetteraAiGalati Is Nothing Then

            sLibriNuovoTestamentoLettereDiPaoloLetteraAiGalati = New ArrayList

        Else
            sLibriNuovoTestamentoLettereDiPaoloLetteraAiGalati.Clear()
        End If

        ' 6 entries, _1231 through _1236.
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiGalati.Add(My.Resources._1231)
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiGalati.Add(My.Resources._1232)
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiGalati.Add(My.Resources._1233)
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiGalati.Add(My.Resources._1234)
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiGalati.Add(My.Resources._1235)
        ' Index 5, the last of this list, so Count is 6.
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiGalati.Add(My.Resources._1236)

        ' Index 4 in Lettere di Paolo.
        sLibriNuovoTestamentoLettereDiPaolo.Add("Lettera agli efesini")

        ' Create-or-clear for Efesini, at position 4.
        If sLibriNuovoTestamentoLettereDiPaoloLetteraAgliEfesini Is Nothing Then

            sLibriNuovoTestamentoLettereDiPaoloLetteraAgliEfesini = New ArrayList

        Else
            sLibriNuovoTestamentoLettereDiPaoloLetteraAgliEfesini.Clear()
        End If

        ' 6 entries, _1237 through _1242.
        sLibriNuovoTestamentoLettereDiPaoloLetteraAgliEfesini.Add(My.Resources._1237)
        sLibriNuovoTestamentoLettereDiPaoloLetteraAgliEfesini.Add(My.Resources._1238)
        sLibriNuovoTestamentoLettereDiPaoloLetteraAgliEfesini.Add(My.Resources._1239)
        sLibriNuovoTestamentoLettereDiPaoloLetteraAgliEfesini.Add(My.Resources._1240)
        sLibriNuovoTestamentoLettereDiPaoloLetteraAgliEfesini.Add(My.Resources._1241)
        ' Index 5, so Count is 6.
        sLibriNuovoTestamentoLettereDiPaoloLetteraAgliEfesini.Add(My.Resources._1242)

        ' Index 5 in Lettere di Paolo.
        sLibriNuovoTestamentoLettereDiPaolo.Add("Lettera ai filippesi")

        ' Create-or-clear for Filippesi, at position 5.
        If sLibriNuovoTestamentoLettereDiPaoloLetteraAiFilippesi Is Nothing Then

            sLibriNuovoTestamentoLettereDiPaoloLetteraAiFilippesi = New ArrayList

        Else
            sLibriNuovoTestamentoLettereDiPaoloLetteraAiFilippesi.Clear()
        End If


        ' 4 entries, _1243 through _1246, so valid indexes are 0 to 3.
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiFilippesi.Add(My.Resources._1243)
        ' Index 1, chapter 2.
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiFilippesi.Add(My.Resources._1244)
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiFilippesi.Add(My.Resources._1245)

        sLibriNuovoTestamentoLettereDiPaoloLetteraAiFilippesi.Add(My.Resources._1246)

        ' Index 6 in Lettere di Paolo.
        sLibriNuovoTestamentoLettereDiPaolo.Add("Lettera ai colossesi")

        ' Create-or-clear for Colossesi, at position 6.
        If sLibriNuovoTestamentoLettereDiPaoloLetteraAiColossesi Is Nothing Then

            sLibriNuovoTestamentoLettereDiPaoloLetteraAiColossesi = New ArrayList

        Else
            sLibriNuovoTestamentoLettereDiPaoloLetteraAiColossesi.Clear()
        End If


        ' 4 entries, _1247 through _1250.
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiColossesi.Add(My.Resources._1247)
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiColossesi.Add(My.Resources._1248)
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiColossesi.Add(My.Resources._1249)

        ' Index 3, the last of this list, so Count is 4.
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiColossesi.Add(My.Resources._1250)

        ' Index 7 in Lettere di Paolo.
        sLibriNuovoTestamentoLettereDiPaolo.Add("Prima lettera ai Tessalonicesi")

        ' Create-or-clear for the first letter to the Tessalonicesi, at position 7.
        If sLibriNuovoTestamentoLettereDiPaoloLetteraAiTessalonicesi1 Is Nothing Then

            sLibriNuovoTestamentoLettereDiPaoloLetteraAiTessalonicesi1 = New ArrayList

        Else
            sLibriNuovoTestamentoLettereDiPaoloLetteraAiTessalonicesi1.Clear()
        End If

        ' 5 entries, _1251 through _1255. The blank lines before the last Add do not change its
        ' index, which is 4.
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiTessalonicesi1.Add(My.Resources._1251)
        ' Index 1, chapter 2. The base is _1251.
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiTessalonicesi1.Add(My.Resources._1252)
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiTessalonicesi1.Add(My.Resources._1253)
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiTessalonicesi1.Add(My.Resources._1254)


        sLibriNuovoTestamentoLettereDiPaoloLetteraAiTessalonicesi1.Add(My.Resources._1255)

        ' Index 8 in Lettere di Paolo.
        sLibriNuovoTestamentoLettereDiPaolo.Add("Seconda lettera ai Tessalonicesi")

        ' Create-or-clear for the second letter to the Tessalonicesi, at position 8.
        If sLibriNuovoTestamentoLettereDiPaoloLetteraAiTessalonicesi2 Is Nothing Then

            sLibriNuovoTestamentoLettereDiPaoloLetteraAiTessalonicesi2 = New ArrayList

        Else
            sLibriNuovoTestamentoLettereDiPaoloLetteraAiTessalonicesi2.Clear()
        End If


        ' 3 entries, _1256 through _1258.
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiTessalonicesi2.Add(My.Resources._1256)
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiTessalonicesi2.Add(My.Resources._1257)

        ' Index 2, the last of this list.
        sLibriNuovoTestamentoLettereDiPaoloLetteraAiTessalonicesi2.Add(My.Resources._1258)

        ' Index 9 in Lettere di Paolo.
        sLibriNuovoTestamentoLettereDiPaolo.Add("Prima lettera a Timoteo")

        ' Create-or-clear for the first letter to Timoteo, at position 9.
        If sLibriNuovoTestamentoLettereDiPaoloLetteraATimoteo1 Is Nothing Then

            sLibriNuovoTestamentoLettereDiPaoloLetteraATimoteo1 = New ArrayList

        Else
            sLibriNuovoTestamentoLettereDiPaoloLetteraATimoteo1.Clear()
        End If

        ' 6 entries, _1259 through _1264.
        sLibriNuovoTestamentoLettereDiPaoloLetteraATimoteo1.Add(My.Resources._1259)
        sLibriNuovoTestamentoLettereDiPaoloLetteraATimoteo1.Add(My.Resources._1260)
        sLibriNuovoTestamentoLettereDiPaoloLetteraATimoteo1.Add(My.Resources._1261)
        sLibriNuovoTestamentoLettereDiPaoloLetteraATimoteo1.Add(My.Resources._1262)
        sLibriNuovoTestamentoLettereDiPaoloLetteraATimoteo1.Add(My.Resources._1263)

        ' Index 5, so Count is 6.
        sLibriNuovoTestamentoLettereDiPaoloLetteraATimoteo1.Add(My.Resources._1264)

        ' Index 10 in Lettere di Paolo.
        sLibriNuovoTestamentoLettereDiPaolo.Add("Seconda lettera a Timoteo")

        ' Create-or-clear for the second letter to Timoteo, at position 10.
        If sLibriNuovoTestamentoLettereDiPaoloLetteraATimoteo2 Is Nothing Then

            sLibriNuovoTestamentoLettereDiPaoloLetteraATimoteo2 = New ArrayList

        Else
            sLibriNuovoTestamentoLettereDiPaoloLetteraATimoteo2.Clear()
        End If


        ' 4 entries, _1265 through _1268.
        sLibriNuovoTestamentoLettereDiPaoloLetteraATimoteo2.Add(My.Resources._1265)
        sLibriNuovoTestamentoLettereDiPaoloLetteraATimoteo2.Add(My.Resources._1266)
        sLibriNuovoTestamentoLettereDiPaoloLetteraATimoteo2.Add(My.Resources._1267)
        ' Index 3, the last of this list.
        sLibriNuovoTestamentoLettereDiPaoloLetteraATimoteo2.Add(My.Resources._1268)

        ' Index 11 in Lettere di Paolo.
        sLibriNuovoTestamentoLettereDiPaolo.Add("Lettera a Tito")

        ' Create-or-clear for Tito, at position 11.
        If sLibriNuovoTestamentoLettereDiPaoloLetteraATito Is Nothing Then

            sLibriNuovoTestamentoLettereDiPaoloLetteraATito = New ArrayList

        Else
            sLibriNuovoTestamentoLettereDiPaoloLetteraATito.Clear()
        End If


        ' 3 entries, _1269 through _1271.
        sLibriNuovoTestamentoLettereDiPaoloLetteraATito.Add(My.Resources._1269)
        sLibriNuovoTestamentoLettereDiPaoloLetteraATito.Add(My.Resources._1270)
        ' Index 2, so Count is 3.
        sLibriNuovoTestamentoLettereDiPaoloLetteraATito.Add(My.Resources._1271)

        ' Index 12, the last name in Lettere di Paolo.
        sLibriNuovoTestamentoLettereDiPaolo.Add("Lettera a Filemone")

        ' Create-or-clear for Filemone, the last list under Lettere di Paolo.
        If sLibriNuovoTestamentoLettereDiPaoloLetteraAFilemone Is Nothing Then

            sLibriNuovoTestamentoLettereDiPaoloLetteraAFilemone = New ArrayList

        Else
            ' After this Clear, the single Add below leaves exactly one text in the list.
            sLibriNuovoTestamentoLettereDiPaoloLetteraAFilemone.Clear()
        End If

        ' The only entry, so this list always has Count 1 after the call.
        sLibriNuovoTestamentoLettereDiPaoloLetteraAFilemone.Add(My.Resources._1272)

        ' Index 3 in the New Testament group list. Like Atti degli apostoli, this single book gets
        ' its own group with a one-name middle list.
        sLibriNuovoTestamento.Add("Lettera agli ebrei")

        ' Created on the first call, like the other one-name group lists.
        If sLibriNuovoTestamentoLetteraAgliEbrei Is Nothing Then

            sLibriNuovoTestamentoLetteraAgliEbrei = New ArrayList

        Else
            ' Clear keeps this group's only name at index 0 on every call.
            sLibriNuovoTestamentoLetteraAgliEbrei.Clear()
        End If

        ' The only name in this group, at index 0.
        sLibriNuovoTestamentoLetteraAgliEbrei.Add("Lettera agli ebrei - Capitoli")

        ' Create-or-clear for the chapters of the one book in this group.
        If sLibriNuovoTestamentoLetteraAgliEbreiCapitoli Is Nothing Then

            sLibriNuovoTestamentoLetteraAgliEbreiCapitoli = New ArrayList

        Else
            sLibriNuovoTestamentoLetteraAgliEbreiCapitoli.Clear()
        End If

        ' 13 entries, _1273 through _1285. Chapter 13 is index 12, _1285.
        sLibriNuovoTestamentoLetteraAgliEbreiCapitoli.Add(My.Resources._1273)
        ' Index 1, chapter 2. Index i holds _1273 + i.
        sLibriNuovoTestamentoLetteraAgliEbreiCapitoli.Add(My.Resources._1274)
        sLibriNuovoTestamentoLetteraAgliEbreiCapitoli.Add(My.Resources._1275)
        sLibriNuovoTestamentoLetteraAgliEbreiCapitoli.Add(My.Resources._1276)
        sLibriNuovoTestamentoLetteraAgliEbreiCapitoli.Add(My.Resources._1277)

        sLibriNuovoTestamentoLetteraAgliEbreiCapitoli.Add(My.Resources._1278)

        ' _1279 is index 6, chapter 7. The blank lines around it do not affect its position.
        sLibriNuovoTestamentoLetteraAgliEbreiCapitoli.Add(My.Resources._1279)
        sLibriNuovoTestamentoLetteraAgliEbreiCapitoli.Add(My.Resources._1280)
        sLibriNuovoTestamentoLetteraAgliEbreiCapitoli.Add(My.Resources._1281)
        sLibriNuovoTestamentoLetteraAgliEbreiCapitoli.Add(My.Resources._1282)
        sLibriNuovoTestamentoLetteraAgliEbreiCapitoli.Add(My.Resources._1283)

        sLibriNuovoTestamentoLetteraAgliEbreiCapitoli.Add(My.Resources._1284)

        sLibriNuovoTestamentoLetteraAgliEbreiCapitoli.Add(My.Resources._1285)

        ' Index 4 in the New Testament group list. This is another single-book group.
        sLibriNuovoTestamento.Add("Lettera di Giacomo")

        ' Create-or-clear for another one-name group list.
        If sLibriNuovoTestamentoLetteraDiGiacomo Is Nothing Then

            sLibriNuovoTestamentoLetteraDiGiacomo = New ArrayList

        Else
            sLibriNuovoTestamentoLetteraDiGiacomo.Clear()
        End If

        ' The only name in this group, at index 0.
        sLibriNuovoTestamentoLetteraDiGiacomo.Add("Lettera di Giacomo - Capitoli")

        ' Create-or-clear for the chapters of this single-book group.
        If sLibriNuovoTestamentoLetteraDiGiacomoCapitoli Is Nothing Then

            sLibriNuovoTestamentoLetteraDiGiacomoCapitoli = New ArrayList

        Else
            sLibriNuovoTestamentoLetteraDiGiacomoCapitoli.Clear()
        End If

        ' 5 entries, _1286 through _1290.
        sLibriNuovoTestamentoLetteraDiGiacomoCapitoli.Add(My.Resources._1286)
        ' Index 1, chapter 2. The base is _1286.
        sLibriNuovoTestamentoLetteraDiGiacomoCapitoli.Add(My.Resources._1287)
        sLibriNuovoTestamentoLetteraDiGiacomoCapitoli.Add(My.Resources._1288)
        sLibriNuovoTestamentoLetteraDiGiacomoCapitoli.Add(My.Resources._1289)
        ' Index 4, so Count is 5.
        sLibriNuovoTestamentoLetteraDiGiacomoCapitoli.Add(My.Resources._1290)

        ' Index 5 in the New Testament group list.
        sLibriNuovoTestamento.Add("Lettere di Pietro")

        ' Book names of Lettere di Pietro: the first letter at 0, the second at 1.
        If sLibriNuovoTestamentoLettereDiPietro Is Nothing Then

            ' Created on the first call. It receives two names, each before its own chapter list.
            sLibriNuovoTestamentoLettereDiPietro = New ArrayList

        Else
            sLibriNuovoTestamentoLettereDiPietro.Clear()
        End If

        ' Index 0 in Lettere di Pietro.
        sLibriNuovoTestamentoLettereDiPietro.Add("Prima lettera di Pietro")

        ' Create-or-clear for the first letter of Pietro.
        If sLibriNuovoTestamentoLettereDiPietroLetteraDiPietro1 Is Nothing Then

            sLibriNuovoTestamentoLettereDiPietroLetteraDiPietro1 = New ArrayList

        Else
            sLibriNuovoTestamentoLettereDiPietroLetteraDiPietro1.Clear()
        End If

        ' 5 entries, _1291 through _1295.
        sLibriNuovoTestamentoLettereDiPietroLetteraDiPietro1.Add(My.Resources._1291)
        sLibriNuovoTestamentoLettereDiPietroLetteraDiPietro1.Add(My.Resources._1292)
        sLibriNuovoTestamentoLettereDiPietroLetteraDiPietro1.Add(My.Resources._1293)
        sLibriNuovoTestamentoLettereDiPietroLetteraDiPietro1.Add(My.Resources._1294)
        ' Index 4, the last of this list, so Count is 5.
        sLibriNuovoTestamentoLettereDiPietroLetteraDiPietro1.Add(My.Resources._1295)

        ' Index 1 in Lettere di Pietro.
        sLibriNuovoTestamentoLettereDiPietro.Add("Seconda lettera di Pietro")

        ' Create-or-clear for the second letter of Pietro, at position 1.
        If sLibriNuovoTestamentoLettereDiPietroLetteraDiPietro2 Is Nothing Then

            sLibriNuovoTestamentoLettereDiPietroLetteraDiPietro2 = New ArrayList

        Else
            sLibriNuovoTestamentoLettereDiPietroLetteraDiPietro2.Clear()
        End If

        ' 3 entries, _1296 through _1298.
        sLibriNuovoTestamentoLettereDiPietroLetteraDiPietro2.Add(My.Resources._1296)
        sLibriNuovoTestamentoLettereDiPietroLetteraDiPietro2.Add(My.Resources._1297)

        ' Index 2, the last of this list.
        sLibriNuovoTestamentoLettereDiPietroLetteraDiPietro2.Add(My.Resources._1298)

        ' Index 6 in the New Testament group list.
        sLibriNuovoTestamento.Add("Lettere di Giovanni")

        ' Book names of Lettere di Giovanni: three letters, at indexes 0, 1 and 2.
        If sLibriNuovoTestamentoLettereDiGiovanni Is Nothing Then

            ' Created on the first call. Three names follow, one per letter.
            sLibriNuovoTestamentoLettereDiGiovanni = New ArrayList

        Else
            sLibriNuovoTestamentoLettereDiGiovanni.Clear()
        End If

        ' Index 0 in Lettere di Giovanni.
        sLibriNuovoTestamentoLettereDiGiovanni.Add("Prima lettera di Giovanni")

        ' Create-or-clear for the first letter of Giovanni.
        If sLibriNuovoTestamentoLettereDiGiovanniLetteraDiGiovanni1 Is Nothing Then

            sLibriNuovoTestamentoLettereDiGiovanniLetteraDiGiovanni1 = New ArrayList

        Else
            sLibriNuovoTestamentoLettereDiGiovanniLetteraDiGiovanni1.Clear()
        End If
        ' 5 entries, _1299 through _1303.
        sLibriNuovoTestamentoLettereDiGiovanniLetteraDiGiovanni1.Add(My.Resources._1299)
        sLibriNuovoTestamentoLettereDiGiovanniLetteraDiGiovanni1.Add(My.Resources._1300)
        sLibriNuovoTestamentoLettereDiGiovanniLetteraDiGiovanni1.Add(My.Resources._1301)
        sLibriNuovoTestamentoLettereDiGiovanniLetteraDiGiovanni1.Add(My.Resources._1302)

        ' Index 4, so Count is 5.
        sLibriNuovoTestamentoLettereDiGiovanniLetteraDiGiovanni1.Add(My.Resources._1303)

        ' Index 1 in Lettere di Giovanni.
        sLibriNuovoTestamentoLettereDiGiovanni.Add("Seconda lettera di Giovanni")

        ' Create-or-clear for the second letter of Giovanni.
        If sLibriNuovoTestamentoLettereDiGiovanniLetteraDiGiovanni2 Is Nothing Then

            sLibriNuovoTestamentoLettereDiGiovanniLetteraDiGiovanni2 = New ArrayList

        Else
            sLibriNuovoTestamentoLettereDiGiovanniLetteraDiGiovanni2.Clear()
        End If
        ' A single entry. The list still exists, so every book under this group can be read the
        ' same way.
        sLibriNuovoTestamentoLettereDiGiovanniLetteraDiGiovanni2.Add(My.Resources._1304)

        ' Index 2, the last name in Lettere di Giovanni.
        sLibriNuovoTestamentoLettereDiGiovanni.Add("Terza lettera di Giovanni")

        ' Create-or-clear for the third letter of Giovanni. The single Add below leaves Count at
        ' 1.
        If sLibriNuovoTestamentoLettereDiGiovanniLetteraDiGiovanni3 Is Nothing Then

            sLibriNuovoTestamentoLettereDiGiovanniLetteraDiGiovanni3 = New ArrayList

        Else
            sLibriNuovoTestamentoLettereDiGiovanniLetteraDiGiovanni3.Clear()
        End If
        ' A single entry, _1305.
        sLibriNuovoTestamentoLettereDiGiovanniLetteraDiGiovanni3.Add(My.Resources._1305)

        ' Index 7 in the New Testament group list. This is a single-book group with a one-name
        ' middle list.
        sLibriNuovoTestamento.Add("Lettera di Giuda")

        ' Create-or-clear for the Giuda group's one-name list.
        If sLibriNuovoTestamentoLetteraDiGiuda Is Nothing Then

            sLibriNuovoTestamentoLetteraDiGiuda = New ArrayList

        Else
            sLibriNuovoTestamentoLetteraDiGiuda.Clear()
        End If

        ' The only name in this group, at index 0.
        sLibriNuovoTestamentoLetteraDiGiuda.Add("Lettera di Giuda - Capitoli")

        ' Create-or-clear for the Giuda chapter list.
        If sLibriNuovoTestamentoLetteraDiGiudaCapitoli Is Nothing Then

            sLibriNuovoTestamentoLetteraDiGiudaCapitoli = New ArrayList

        Else
            ' After this Clear, only the single Add below fills the list.
            sLibriNuovoTestamentoLetteraDiGiudaCapitoli.Clear()
        End If
        ' A single entry, _1306, so index 0 is the only valid chapter index.
        sLibriNuovoTestamentoLetteraDiGiudaCapitoli.Add(My.Resources._1306)

        ' Index 8, the last name in the New Testament group list. It is also the last list this
        ' method fills.
        sLibriNuovoTestamento.Add("Apocalisse")

        ' Create-or-clear for the last group list the method touches.
        If sLibriNuovoTestamentoApocalisse Is Nothing Then

            sLibriNuovoTestamentoApocalisse = New ArrayList

        Else
            sLibriNuovoTestamentoApocalisse.Clear()
        End If

        ' The only name in this group, at index 0.
        sLibriNuovoTestamentoApocalisse.Add("Apocalisse - Capitoli")

        ' Create-or-clear for the last chapter list.
        If sLibriNuovoTestamentoApocalisseCapitoli Is Nothing Then

            sLibriNuovoTestamentoApocalisseCapitoli = New ArrayList

        Else
            sLibriNuovoTestamentoApocalisseCapitoli.Clear()
        End If

        ' 22 entries, _1307 through _1328. Chapter 22 is index 21, _1328, the highest resource
        ' used here.
        sLibriNuovoTestamentoApocalisseCapitoli.Add(My.Resources._1307)
        ' Index 1, chapter 2. Index i holds _1307 + i.
        sLibriNuovoTestamentoApocalisseCapitoli.Add(My.Resources._1308)
        sLibriNuovoTestamentoApocalisseCapitoli.Add(My.Resources._1309)
        sLibriNuovoTestamentoApocalisseCapitoli.Add(My.Resources._1310)
        sLibriNuovoTestamentoApocalisseCapitoli.Add(My.Resources._1311)
        sLibriNuovoTestamentoApocalisseCapitoli.Add(My.Resources._1312)
        sLibriNuovoTestamentoApocalisseCapitoli.Add(My.Resources._1313)
        sLibriNuovoTestamentoApocalisseCapitoli.Add(My.Resources._1314)
        sLibriNuovoTestamentoApocalisseCapitoli.Add(My.Resources._1315)
        sLibriNuovoTestamentoApocalisseCapitoli.Add(My.Resources._1316)
        sLibriNuovoTestamentoApocalisseCapitoli.Add(My.Resources._1317)
        sLibriNuovoTestamentoApocalisseCapitoli.Add(My.Resources._1318)
        sLibriNuovoTestamentoApocalisseCapitoli.Add(My.Resources._1319)

        ' _1320 is index 13, chapter 14: 1320 - 1307 = 13.
        sLibriNuovoTestamentoApocalisseCapitoli.Add(My.Resources._1320)

        sLibriNuovoTestamentoApocalisseCapitoli.Add(My.Resources._1321)
        sLibriNuovoTestamentoApocalisseCapitoli.Add(My.Resources._1322)
        sLibriNuovoTestamentoApocalisseCapitoli.Add(My.Resources._1323)
        sLibriNuovoTestamentoApocalisseCapitoli.Add(My.Resources._1324)
        sLibriNuovoTestamentoApocalisseCapitoli.Add(My.Resources._1325)
        sLibriNuovoTestamentoApocalisseCapitoli.Add(My.Resources._1326)
        ' _1327 is index 20. One more Add follows and closes the method.
        sLibriNuovoTestamentoApocalisseCapitoli.Add(My.Resources._1327)
        sLibriNuovoTestamentoApocalisseCapitoli.Add(My.Resources._1328)

    End Sub


End Class
