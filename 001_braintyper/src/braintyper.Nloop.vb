Partial Public Class braintyper

    ''' <summary>
    ''' Writes the exported memscan&lt;srce&gt; for one level to file number 2, which must already be
    ''' open: a C loop over the a neurons of level, 16 a pass, whose body is unrolled here by VB
    ''' i = 0 To 15, one block per neuron (i+&lt;VB i&gt;), then the level's regulation. n and levi
    ''' carry on from memscanSTIM and the level before, so the nine calls run in level order.
    ''' </summary>
    Public Sub nloop()
        Dim nn, inp, dly, frs, tir As String
        PrintLine(2)
        PrintLine(2)
        PrintLine(2, "extern ""C"" pascal __declspec(dllexport) long memscan" & srce & "(long *gui, long *ac)")
        PrintLine(2, "{", TAB(75), "//" & level & " lvl")
        PrintLine(2, "    for(i=0;i<" & a & ";i=i+16)")
        PrintLine(2, "    {")
        For i = 0 To 15
            ' The C loop index is a multiple of 16, so i Mod 4 here is the neuron type n0..n3.
            nn = "(i+" & i & ")"
            inp = level & "[0][" & nn & "]"
            dly = level & "[1][" & nn & "]"
            frs = level & "[2][" & nn & "]"
            tir = level & "[3][" & nn & "]"
            PrintLine(2)
            PrintLine(2, TAB(75), "//N " & nn & " n" & i Mod 4)
            If a = 65536 Then
                PrintLine(2, "        p=" & nn & "%256;", TAB(46), "//zero-self position, 64k lvl")
            Else
                PrintLine(2, "        p=128;", TAB(46), "//zero-self position")
            End If
            ' Every skip jumps to this block's own end label. C labels are function-wide, so nxt
            ' numbers them across the whole file.
            PrintLine(2, "        if(" & inp & "==0){goto next" & nxt & ";}", TAB(46), "//no input")
            PrintLine(2, "        if(" & tir & ">0){" & tir & "=" & tir & "-1; goto next" & nxt & ";} //tired; rest")
            PrintLine(2, "        if(" & inp & ">reg1[" & srce & "]){" & inp & "=" & inp & "-reg1[" & srce & "];} //pre-reg")
            PrintLine(2, "        else{" & inp & "=0; goto next" & nxt & ";}")
            ' A delay of 0 fires at once; 255 needs a full input.
            PrintLine(2, "        if(" & dly & ">" & inp & "){" & dly & "=" & dly & "-" & inp & "; goto next" & nxt & ";} //delay")
            PrintLine(2, "        " & dly & "=255;", TAB(46), "//FIRE; reset itsDelay for next use")
            PrintLine(2, "        " & frs & "=" & frs & "+1;")
            PrintLine(2, "        if(" & frs & ">=g237){" & frs & "=0; " & tir & "=g237;} //tire")
            PrintLine(2, "        count[" & srce & "]=count[" & srce & "]+1;", TAB(46), "//level reg activity counter")
            PrintLine(2, TAB(75), "//FIRE-TOs")
            PrintLine(2, "        for(j=5;j<32;j++)", TAB(46), "//collaterals & AOL itsOuts")
            PrintLine(2, "        {")
            PrintLine(2, "            k=" & level & "[j][" & nn & "];")
            PrintLine(2, "            if(k!=p){iaoltemp=" & nn & "+k-p;", TAB(46), "//k==p is the empty value")
            PrintLine(2, "            if(" & level & "[0][iaoltemp]+hit[" & srce & "]<256){" & level & "[0][iaoltemp]=" & level & "[0][iaoltemp]+hit[" & srce & "];}")
            PrintLine(2, "            else{" & level & "[0][iaoltemp]=255;} }")
            PrintLine(2, "        }")
            ' The AOM tables as m_emset builds them: n3 global to all nine levels, n0 -1 FB,
            ' n2 +1 projection. On ASSC, srce2 18 to 21 picks the quarter.
            If i Mod 4 = 3 Then
                srce2 = srce
                For trgt = 0 To 8
                    aomfire(levl(srce) & levl(trgt))
                Next trgt
            End If
            If i Mod 4 = 0 And srce > 1 And srce < 8 Then
                srce2 = srce : trgt = srce - 2
                aomfire("IOFB" & levl(trgt))
            End If
            If i Mod 4 = 0 And srce = 8 Then
                For srce2 = 18 To 21
                    trgt = srce2 - 2
                    aomfire("IOFB" & levl(trgt))
                Next srce2
            End If
            If i Mod 4 = 2 And (srce = 6 Or srce = 7) Then
                srce2 = srce + 10 : trgt = srce2 + 2
                aomfire(levl(srce2) & "PROJ")
            End If
            If i Mod 4 = 2 And srce = 8 Then
                ' IHI1 and OHI1 project up to IHI2 and OHI2, which project onto each other.
                For srce2 = 18 To 21
                    trgt = srce2 + 2 : If srce2 > 19 Then trgt = 41 - srce2
                    aomfire(levl(srce2) & "PROJ")
                Next srce2
            End If
            autoAOMt()
            holdAMidft()
            PrintLine(2)
            PrintLine(2, "        ac[n]=" & inp & "; ac[n+1]=" & nn & "+levi; n=n+2; //graphics: input & address")
            PrintLine(2, "        " & inp & "=" & inp & "/2;", TAB(46), "//post-fire div")
            PrintLine(2, "next" & nxt & ": ;")
            nxt = nxt + 1
        Next i
        PrintLine(2, "    }")
        PrintLine(2)
        PrintLine(2, TAB(75), "//lvl reg")
        PrintLine(2, "    if(count[" & srce & "]>hot[" & srce & "]){reg1[" & srce & "]=reg1[" & srce & "]+1; if(hit[" & srce & "]>1){hit[" & srce & "]=hit[" & srce & "]-1;}}")
        PrintLine(2, "    if(count[" & srce & "]<hot[" & srce & "]){if(reg1[" & srce & "]>0){reg1[" & srce & "]=reg1[" & srce & "]-1;} if(hit[" & srce & "]<hitmax[" & srce & "]){hit[" & srce & "]=hit[" & srce & "]+1;}}")
        PrintLine(2, "    count[" & srce & "]=0;")
        PrintLine(2)
        PrintLine(2, "    levi=levi+" & a & ";", TAB(46), "//next level's graphics addresses")
        PrintLine(2, "    ac[n]=0;", TAB(46), "//end-of-graphics flag; the next level writes over it")
        PrintLine(2, "    return 0;")
        PrintLine(2, "}")
    End Sub

    ''' <summary>
    ''' Writes the FIRE-TOs of neuron (i+&lt;VB i&gt;) through the AOM table tbl, whose source and
    ''' target are srce2 and trgt as gs and levl index them: column N/4, [1] the offset om,
    ''' [2..g182-1] outs k reaching k*gs(trgt)+om, and pm=N/gs(srce2) the empty value. 18 to 21
    ''' are ASSC's quarters, counted from the quarter's start; a source quarter is tested at run
    ''' time.
    ''' </summary>
    Private Sub aomfire(ByVal tbl As String)
        Dim quarterStart() As Long = {0, 49152, 16384, 32768}
        Dim nn As String = "(i+" & i & ")"
        Dim col As String = "n" & i Mod 4
        Dim targetLevel As String = levl(trgt)
        Dim targetIndex As String = "ioaomi"
        Dim targetStart As String = ""
        Dim hitIndex As Integer = trgt Mod 10
        If trgt > 17 Then targetLevel = "ASSC" : targetIndex = "asaomi" : targetStart = quarterStart(trgt - 18) & "+" : hitIndex = 8
        If srce2 > 17 Then
            PrintLine(2, "        if(" & nn & ">=" & quarterStart(srce2 - 18) & " && " & nn & "<" & quarterStart(srce2 - 18) + 16384 & "){", TAB(75), "//" & levl(srce2))
            nn = "(" & nn & "-" & quarterStart(srce2 - 18) & ")"
        End If
        PrintLine(2, "        " & col & "=" & nn & "/4; pm=" & nn & "/" & gs(srce2) & "; om=" & tbl & "[1][" & col & "];", TAB(75), "//AOM " & tbl)
        PrintLine(2, "        for(j=2;j<g182;j++)")
        PrintLine(2, "        {")
        PrintLine(2, "            k=" & tbl & "[j][" & col & "];")
        PrintLine(2, "            if(k!=pm){" & targetIndex & "=" & targetStart & "(k*" & gs(trgt) & ")+om;", TAB(46), "//k==pm is the empty value")
        PrintLine(2, "            if(" & targetLevel & "[0][" & targetIndex & "]+hit[" & hitIndex & "]<256){" & targetLevel & "[0][" & targetIndex & "]=" & targetLevel & "[0][" & targetIndex & "]+hit[" & hitIndex & "];}")
        PrintLine(2, "            else{" & targetLevel & "[0][" & targetIndex & "]=255;} }")
        PrintLine(2, "        }")
        If srce2 > 17 Then PrintLine(2, "        }")
    End Sub

End Class
