<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each file is written by a click on the real form, shown so that Load fills its tables, with a
''' fresh temporary folder as the current directory; the tests of rules read the file it wrote.
''' </summary>
Public Class GenerateTests
    ''' <summary>
    ''' Caches each generated file's text by file name, so each button is clicked once however many
    ''' tests read its file; the assembly attribute runs tests one at a time, so this shared
    ''' dictionary is never used concurrently.
    ''' </summary>
    Private Shared ReadOnly written As New Dictionary(Of String, String)
    ''' <summary>
    ''' Index s here is the level's srce number 0 to 8 in the generated code, and sizes(s) is that
    ''' level's neuron count a.
    ''' </summary>
    Private Shared ReadOnly levels() As String = {"IN_A", "OUTA", "IN_B", "OUTB", "IN_C", "OUTC", "IN_D", "OUTD", "ASSC"}
    Private Shared ReadOnly sizes() As Integer = {1024, 1024, 4096, 4096, 16384, 16384, 65536, 65536, 65536}

    ''' <summary>
    ''' Returns the cached text if present, or else clicks the button in a fresh temporary folder,
    ''' checks the form's label reads OK, reads back the file and deletes the folder.
    ''' </summary>
    Private Shared Function Generate(button As String, label As String, name As String) As String
        If written.ContainsKey(name) Then Return written(name)
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Dim back As String = Directory.GetCurrentDirectory()
        Directory.CreateDirectory(folder)
        Using form As New Global.braintyper.braintyper()
            form.Show()
            ' Switched only after Show, so only the click writes into the temporary folder.
            Directory.SetCurrentDirectory(folder)
            Try
                CType(form.Controls(button), Button).PerformClick()
            Finally
                ' Restored in Finally, so a click that throws does not leave later tests running
                ' in a folder that is about to be deleted.
                Directory.SetCurrentDirectory(back)
            End Try
            Assert.Equal("OK", form.Controls(label).Text)
        End Using
        ' PrintLine's print zones put spaces between an array's name and its subscripts.
        written(name) = Regex.Replace(File.ReadAllText(Path.Combine(folder, name)), "(\w)\s+\[", "$1[")
        ' Safe to delete because the text is already held in the cache.
        Directory.Delete(folder, True)
        Return written(name)
    End Function

    Private Shared Function Brain() As String
        Return Generate("braincppType", "Label2", "brain.cpp")
    End Function

    Private Shared Function Memscanf() As String
        Return Generate("memscanfType", "Label3", "memscanf.cpp")
    End Function

    Private Shared Function Memassayf() As String
        Return Generate("memassayfType", "Label4", "memassayf.cpp")
    End Function

    ''' <summary>The exported functions of a generated file, by name, in the file's order.</summary>
    Private Shared Function Functions(cpp As String) As Dictionary(Of String, String)
        Dim found As New Dictionary(Of String, String)
        ' Each match starts a function, and its body runs to the next match or to the end of the
        ' file, so anything after the last function counts as part of it.
        Dim heads = Regex.Matches(cpp, "extern ""C"" pascal __declspec\(dllexport\) long (\w+)\(")
        For h = 0 To heads.Count - 1
            Dim ending As Integer = If(h + 1 < heads.Count, heads(h + 1).Index, cpp.Length)
            found.Add(heads(h).Groups(1).Value, cpp.Substring(heads(h).Index, ending - heads(h).Index))
        Next
        Return found
    End Function

    ''' <summary>The arrays that a function walks into or out of dat, with their sizes, in order.</summary>
    Private Shared Function DatBlocks(body As String, copy As String) As List(Of String)
        ' The copy pattern must hold exactly one capture group, the array name, so each entry
        ' reads like "IN_A 1024": group 2 is the name and group 1 is the size.
        Return Regex.Matches(body, "for\(i=0;i<(\d+);i\+\+\)\s*\{\s*for\(j=0;j<32;j\+\+\)\s*\{\s*" & copy).
            Cast(Of Match)().Select(Function(m) m.Groups(2).Value & " " & m.Groups(1).Value).ToList()
    End Function

    Private Shared Function Saved() As List(Of String)
        Return DatBlocks(Functions(Brain())("autosave"), "dat\[k\]=\s*(\w+)\[j\]\[i\];")
    End Function

    <Fact>
    Public Sub BrainCppButtonWritesTheDllsSaveLoadAndInit()
        Dim f = Functions(Brain())
        ' Exactly these eight exported functions, in this order.
        Assert.Equal({"autosave", "restoras", "dFtSave", "dFtLoad", "vcSave", "vcLoad", "guiset", "m_emset"}, f.Keys)
        For s = 0 To 8
            ' For each level, m_emset loops over its size, sets its delay row to 255, and fills
            ' one table per target level, named source then target (for example IN_AOUTA) and
            ' indexed through pm.
            Assert.Contains("for(i=0;i<" & sizes(s) & ";i++)", f("m_emset"))
            Assert.Contains(levels(s) & "[1][i]=255;", f("m_emset"))
            For Each t In levels
                Assert.Contains(levels(s) & t & "[0][(pm*", f("m_emset"))
            Next
        Next
    End Sub

    <Fact>
    Public Sub AutosaveAndRestorasWalkTheSameArraysInTheSameOrder()
        Dim saves = Saved()
        Dim restored = DatBlocks(Functions(Brain())("restoras"), "(\w+)\[j\]\[i\]=dat\[k\];")
        ' The generated k walks dat without ever being reset, so restoras must copy exactly the
        ' arrays autosave copies, in the same order and with the same sizes; the 106 blocks total
        ' 887296 columns.
        Assert.Equal(106, saves.Count)
        Assert.Equal(saves, restored)
        Assert.Equal(887296, saves.Sum(Function(x) CInt(x.Split(" "c)(1))))
    End Sub

    <Fact>
    Public Sub MemassayfButtonWritesTwelveAssays()
        Dim f = Functions(Memassayf())
        Assert.Equal(Enumerable.Range(0, 12).Select(Function(x) "memassay" & x), f.Keys)
        ' memassay<t> counts the n3 columns of each table levl(s)&levl(t) that still hold pm.
        For t = 0 To 8
            For s = 0 To 8
                ' The i=3 start and the step of 4 visit only the n3 columns.
                Assert.Contains("for(i=3;i<" & sizes(s) & ";i=i+4)", f("memassay" & t))
                Assert.Contains("if(" & levels(s) & levels(t) & "[j][n3]==pm){", f("memassay" & t))
            Next
        Next
        ' The last two assays check the IOFB feedback tables and the PROJ projection tables, which
        ' belong to no source and target pair.
        Assert.Contains("if(IOFBIHI1[j][n0]==pm){", f("memassay10"))
        Assert.Contains("if(OHI2PROJ[j][n2]==pm){", f("memassay11"))
    End Sub

    <Fact>
    Public Sub MemscanfButtonWritesTheStimAndOneScanPerLevel()
        Dim f = Functions(Memscanf())
        ' memscanSTIM comes first, followed by one scan per level in level order.
        Assert.Equal({"memscanSTIM"}.Concat(Enumerable.Range(0, 9).Select(Function(x) "memscan" & x)), f.Keys)
        For s = 0 To 8
            Dim scan = f("memscan" & s)
            Assert.Contains("for(i=0;i<" & sizes(s) & ";i=i+16)", scan)
            ' Sixteen neuron blocks a pass, each firing, adding to its level's count and graphics.
            Assert.Equal(16, Regex.Matches(scan, "count\[" & s & "\]=count\[" & s & "\]\+1;").Count)
            ' Every block writes its address into the graphics, offset by levi, which each scan
            ' advances by its own size.
            Assert.Equal(16, Regex.Matches(scan, "ac\[n\+1\]=\(i\+\d+\)\+levi;").Count)
            Assert.Contains("levi=levi+" & sizes(s) & ";", scan)
            Assert.Contains("count[" & s & "]=0;", scan)
            ' A random stim gives up on its slice after four draws a neuron, so a full slice can't hang.
            Assert.Matches("rsTry=0;.*\s*rsLoop" & s & ":\s*if\(\+\+rsTry>4\*rsOfst\)\{m=m\+rsOfst;continue;\}", f("memscanSTIM"))
        Next
    End Sub

    <Fact>
    Public Sub ScansAndAssaysNameOnlyArraysThatAutosaveSaves()
        Dim names = Saved().Select(Function(x) x.Split(" "c)(0)).ToList()
        For Each cpp In {Memassayf(), Memscanf()}
            ' Any name of four or more characters that starts with a capital and is followed by a
            ' bracket counts as an array, and it must appear in autosave's list.
            For Each m As Match In Regex.Matches(cpp, "\b([A-Z][A-Z0-9_]{3,})\[")
                Assert.Contains(m.Groups(1).Value, names)
            Next
        Next
    End Sub

    <Fact>
    Public Sub EveryGotoHasOneLabelAndBracesBalance()
        For Each cpp In {Brain(), Memscanf(), Memassayf()}
            For Each body In Functions(cpp).Values
                ' Comments are stripped first, so labels, gotos and braces inside comments are not
                ' counted.
                Dim code As String = Regex.Replace(body, "//.*", "")
                Dim labels = Regex.Matches(code, "^(\w+):", RegexOptions.Multiline).Cast(Of Match)().Select(Function(m) m.Groups(1).Value).ToList()
                Assert.Equal(labels.Distinct().Count(), labels.Count)
                For Each m As Match In Regex.Matches(code, "goto (\w+);")
                    Assert.Contains(m.Groups(1).Value, labels)
                Next
                ' Counting braces only proves that the totals match, not that they nest correctly.
                Assert.Equal(code.Count(Function(c) c = "{"c), code.Count(Function(c) c = "}"c))
            Next
        Next
    End Sub

    <Fact>
    Public Sub ScansTakeTheLinkEmptyValueByLevelSize()
        Dim f = Functions(Memscanf())
        For s = 0 To 8
            ' On the 65536 levels p follows the neuron's low byte, as init() set the links up.
            Assert.Equal(If(s > 5, 0, 16), Regex.Matches(f("memscan" & s), "p=128;").Count)
            Assert.Equal(If(s > 5, 16, 0), Regex.Matches(f("memscan" & s), "p=\(i\+\d+\)%256;").Count)
        Next
    End Sub

    <Fact>
    Public Sub TelegraphAndIdftBlocksFallInsideTheirLevelsScan()
        Dim f = Functions(Memscanf())
        For s = 0 To 8
            Dim scan = f("memscan" & s)
            ' Telegraph and Idft marks must come before the levi update, so they fall inside this
            ' level's scan rather than after it.
            Dim ending As Integer = scan.IndexOf("levi=levi+")
            Dim marks = Regex.Matches(scan, "//(\w+) %\d+=\d+ n3")
            Assert.NotEmpty(marks)
            For Each m As Match In marks
                Assert.Equal(levels(s), m.Groups(1).Value)
                Assert.True(m.Index < ending)
            Next
            ' FM[3] appears only in the scans for levels 1 and 8.
            Assert.Equal(s = 1 Or s = 8, scan.Contains("FM[3]"))
        Next
    End Sub

    <Fact>
    Public Sub AsscQuartersCountFromTheirStart()
        Dim f = Functions(Memscanf())
        Dim assc = f("memscan8")
        ' Source quarter srce2=20 starts at quarterStart(2)=16384, so its blocks are guarded to
        ' 16384 up to 32768.
        Assert.Contains("if((i+0)>=16384 && (i+0)<32768){", assc)
        ' The index is rebased to the quarter's start, and pm divides by gs(20), which is 64.
        Assert.Contains("n0=((i+0)-16384)/4; pm=((i+0)-16384)/64; om=IOFBIHI1[1][n0];", assc)
        ' IHI2 projects to trgt=41-20=21, so the target start is quarterStart(3)=32768.
        Assert.Matches("k=IHI2PROJ\[j\]\[n2\];\s*if\(k!=pm\)\{asaomi=32768\+\(k\*64\)\+om;", assc)
        ' Level 7 projects with srce2=17 to trgt=19, whose quarter starts at 49152.
        Assert.Matches("k=OUTDPROJ\[j\]\[n2\];\s*if\(k!=pm\)\{asaomi=49152\+\(k\*64\)\+om;", f("memscan7"))
        ' Target 16 is below 18, so it uses ioaomi with no quarter start and a step of gs(16)=256.
        Assert.Matches("k=IOFBIN_D\[j\]\[n0\];\s*if\(k!=pm\)\{ioaomi=\(k\*256\)\+om;", assc)
        ' The 35 mod 64 links of the outer quarters raise their IN_D and OUTD cells once a pass.
        Assert.Equal(1, Regex.Matches(assc, "=IN_D\[0\]\[\(\(i\+3-35\)\*4\)\+131\]\+g238;").Count)
        Assert.Equal(1, Regex.Matches(assc, "=OUTD\[0\]\[\(\(i\+3-49187\)\*4\)\+131\]\+g238;").Count)
    End Sub
End Class
