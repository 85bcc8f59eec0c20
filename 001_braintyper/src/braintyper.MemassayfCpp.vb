' Clicking memassayfType writes a C++ source file, memassayf.cpp, made of twelve exported
' functions named memassay0 through memassay11. Each generated function walks the neuron indexes
' of one or more levels. For each index it counts the entries in a range of an out-list array that
' equal a computed position. It scales the count into a colour value and stores count/address
' pairs in ac at a fixed stride, then writes a 0 terminator. memassay0–8 come from nested loops
' over the class's b, gs and levl tables, while memassay9–11 are written as separate blocks.
' Label4 is cleared first and set to "OK" only after FileClose.
Partial Public Class braintyper
	
	Private Sub memassayfType_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles memassayfType.Click

        ' If anything below throws, the label stays blank, so "OK" appears only after a complete
        ' write.
        Label4.Text = "" 'and erase previous run message...
        ' A relative path, resolved against the current working directory; OpenMode.Output
        ' replaces any earlier file each run.
        outpath = "memassayf.cpp"
        ' Every PrintLine below targets file number 2, so it must stay open until the FileClose at
        ' the end.
        FileOpen(2, outpath, OpenMode.Output)

        ' These header lines reach the output verbatim as C++ comments.
        PrintLine(2, "//memassayf.cpp ACdll 6-2-04 bak225 from bak142")
        PrintLine(2, "//Bcb6 ver")
        PrintLine(2, "//memassayf 0-11 for zero init follow-ups")
        PrintLine(2, "//")
        PrintLine(2, "")
        PrintLine(2, "#include <windows.h>")
        ' Doubled quotes in a VB literal become single quotes, so the output line is #include
        ' "memassayf.h".
        PrintLine(2, "#include ""memassayf.h""")
        PrintLine(2, "")
        PrintLine(2, "#include <stdlib.h>")
        PrintLine(2, "#include <stdio.h>")
        PrintLine(2, "#include <time.h>")
        PrintLine(2, "")
        PrintLine(2, "")
        ' The generated functions keep their counters and cursors in these shared globals, which
        ' is why each function resets levi and n on entry.
        PrintLine(2, "extern long i,j,n,levi,n0,n2,n3;")
        ' Being unsigned char, p and pm keep only the low 8 bits of what is assigned: a quotient
        ' of 300 stored in pm becomes 44.
        PrintLine(2, "extern unsigned char p,pm;")
        PrintLine(2, "")
        PrintLine(2, "//brain neuron arrays... [neuron feature ""nf""][neuron ""N""]")
        PrintLine(2, "//  local ""LSB"" (AOL) N types:")
        PrintLine(2, "//nf0=itsInput")
        PrintLine(2, "//nf1=itsDelay")
        PrintLine(2, "//nf2=itsFires")
        PrintLine(2, "//nf3=itsTire")
        PrintLine(2, "//nf4=itsAOLindex")
        PrintLine(2, "//nf5-8=collateral stim itsOuts; permanent out addrs")
        PrintLine(2, "//nf9-31=itsOuts, AOL... neighborhood addresses for FIRE-TOs")
        PrintLine(2, "")
        PrintLine(2, "//  long range ""MSB"" (AOM) N types:")
        PrintLine(2, "//nf0=AOM targeting index; 0-255 grps @ target level")
        PrintLine(2, "//nf1=offset within targeted grp, relative to this N's offset")
        PrintLine(2, "//nf2-31=itsOuts, AOM... addresses for FIRE-TOs")
        PrintLine(2, "")
        PrintLine(2, "")
        PrintLine(2, "")
        PrintLine(2, "")
        PrintLine(2, "")
        PrintLine(2, "")
        ' One pass per target level, emitting memassay0 through memassay8; trgt is concatenated
        ' into the exported name, e.g. trgt=3 gives memassay3.
        For trgt = 0 To 8
            PrintLine(2, "extern ""C"" pascal __declspec(dllexport) long memassay" & trgt & "(long *gui, long *ac)")
            PrintLine(2, "{levi=0;n=0;")
            PrintLine(2, "")
            ' Nine source blocks go into the same function, so each of memassay0–8 scans all nine
            ' source levels in order.
            For srce = 0 To 8
                ' i starts at 3 and steps by 4, visiting 3, 7, 11, …; b(srce) is written as a
                ' literal, so table values are fixed in the C++ text when it is generated.
                PrintLine(2, "    for(i=3;i<" & b(srce) & ";i=i+4){ //n3s do this")
                PrintLine(2, "    pm=i/" & gs(srce) & "; //zero-self position MSB")
                ' Integer division makes n3 count the visited entries from 0: i=3 gives 0, i=7
                ' gives 1.
                PrintLine(2, "    n3=i/4; //AOM index... 1/4 density... 1/4 array size of AOL (all ns do)")
                ' ac[n+1] holds the absolute address i+levi, where levi is the sum of b over the
                ' levels already written.
                PrintLine(2, "    ac[n]=0;ac[n+1]=i+levi; //init graphics indicator & set address")
                ' j covers 2 to gui[182]-1, so gui[182]-2 entries are checked per index.
                PrintLine(2, "    for(j=2;j<gui[182];j++) { //check the OutList")
                ' The emitted identifier is levl(srce) followed directly by levl(trgt), so each
                ' pair of table strings must name an array the C++ project declares or the output
                ' won't compile.
                PrintLine(2, "    if(" & levl(srce) & levl(trgt) & "[j][n3]==pm){")
                PrintLine(2, "    ac[n]++;               }} //change in memory from zero init")
                ' 255/(gui[182]-2) is integer division: with gui[182]=12, ten entries are checked,
                ' the step is 25 and ten matches give 250; gui[182] must be above 2 to avoid a
                ' zero divisor, and above 257 the step becomes 0.
                PrintLine(2, "    ac[n]=ac[n]*(255/(gui[182]-2)); //AOM color step")
                ' Zero is reserved as the terminator, so a zero result is stored as 1.
                PrintLine(2, "    if(ac[n]==0){ac[n]=1;} //0 flags end-of-data")
                ' Each record takes 300 slots of ac, leaving room between records.
                PrintLine(2, "    n=n+300;             } //graphics advance")
                ' levi advances only between blocks; after the ninth nothing follows that needs
                ' it.
                If (srce < 8) Then
                    PrintLine(2, "")
                    PrintLine(2, "    levi=levi+" & b(srce) & "; //advance to next level, for setting graphics addresses")
                    PrintLine(2, "")
                End If
            Next srce
            PrintLine(2, "")
            ' Written after the last n increment, so the terminator lands just past the final
            ' record.
            PrintLine(2, "    ac[n]=0; //end-of-graphics flag")
            PrintLine(2, "")
            PrintLine(2, "    return 0;")
            PrintLine(2, "}")
            PrintLine(2, "")
            PrintLine(2, "")
            PrintLine(2, "")
            PrintLine(2, "")
        Next trgt

        '//TRGT 9 TRACE BACK TO SRCES ONLY...
        PrintLine(2, "extern ""C"" pascal __declspec(dllexport) long memassay9(long *gui, long *ac)")
        PrintLine(2, "{levi=0;n=0;")
        PrintLine(2, "")
        For srce = 0 To 8
            ' Levels smaller than 65536 use a fixed position 128, set once before their loop.
            If (b(srce) < 65536) Then
                PrintLine(2, "    p=128; //zero-self position LSB")
            End If
            PrintLine(2, "    for(i=0;i<" & b(srce) & ";i++)  { //all ns do this")
            If (b(srce) = 65536) Then
                ' For 65536-entry levels the position cycles with the index: i=300 gives p=44.
                PrintLine(2, "    p=i%256; //zero-self position LSB")
            End If
            PrintLine(2, "    ac[n]=0;ac[n+1]=i+levi; //init graphics indicator & set address")
            ' 23 slots are checked, so the largest count 23 times the step of 11 is 253.
            PrintLine(2, "    for(j=9;j<32;j++) { //check the OutList")
            PrintLine(2, "    if(" & levl(srce) & "[j][i]==p){")
            PrintLine(2, "    ac[n]++;         }} //change in memory from zero init")
            PrintLine(2, "    ac[n]=ac[n]*11; //AOL color step")
            PrintLine(2, "    if(ac[n]==0){ac[n]=1;} //0 flags end-of-data")
            ' The advance depends on i%4: 60, 30, 60, then 300, so each group of four indexes
            ' moves n by 450.
            PrintLine(2, "    if(i%4==0){n=n+60;} //graphics advance by n type")
            PrintLine(2, "    if(i%4==1){n=n+30;}")
            PrintLine(2, "    if(i%4==2){n=n+60;}")
            PrintLine(2, "    if(i%4==3){n=n+300;} }")
            If (srce < 8) Then
                PrintLine(2, "")
                PrintLine(2, "    levi=levi+" & b(srce) & "; //advance to next level, for setting graphics addresses")
                PrintLine(2, "")
            End If
        Next srce
        PrintLine(2, "")
        PrintLine(2, "    ac[n]=0; //end-of-graphics flag")
        PrintLine(2, "")
        PrintLine(2, "    return 0;")
        PrintLine(2, "}")
        PrintLine(2, "")
        PrintLine(2, "")
        PrintLine(2, "")
        PrintLine(2, "")

        '//TRGT 10 TRACE BACK TO THE N0s AND SRCES...
        PrintLine(2, "extern ""C"" pascal __declspec(dllexport) long memassay10(long *gui, long *ac)")
        ' Unlike memassay0–9, addresses here start from levi=2048 rather than 0.
        PrintLine(2, "{levi=2048;n=0; //srce starts at IN_B")
        PrintLine(2, "")
        ' Each source maps to target srce-2 (srce 12 reads IOFB plus levl(10)), but the loop
        ' bound, divisor and levi step still come from srce.
        For srce = 12 To 18  'OclR-Lft 12-18 --> N0L-Lft 10-16
            trgt = srce - 2
            ' i starts at 0 and steps by 4, so these blocks visit indexes 0, 4, 8, ….
            PrintLine(2, "    for(i=0;i<" & b(srce) & ";i=i+4){ //n0s do this")
            PrintLine(2, "    pm=i/" & gs(srce) & "; //zero-self position MSB")
            PrintLine(2, "    n0=i/4; //AOM index... 1/4 density... 1/4 array size of AOL (all ns do)")
            PrintLine(2, "    ac[n]=0;ac[n+1]=i+levi; //init graphics indicator & set address")
            PrintLine(2, "    for(j=2;j<gui[182];j++) { //check the OutList")
            PrintLine(2, "    if(IOFB" & levl(trgt) & "[j][n0]==pm){")
            PrintLine(2, "    ac[n]++;               }} //change in memory from zero init")
            PrintLine(2, "    ac[n]=ac[n]*(255/(gui[182]-2)); //AOM color step")
            PrintLine(2, "    if(ac[n]==0){ac[n]=1;} //0 flags end-of-data")
            ' Records here are 60 slots apart instead of 300.
            PrintLine(2, "    n=n+60;              } //graphics advance")
            PrintLine(2, "")
            PrintLine(2, "    levi=levi+" & b(srce) & "; //advance to next level, for setting graphics addresses")
            PrintLine(2, "")
        Next srce
        ' The remaining sources are written in the order 20, 21, 19, so records and addresses in
        ' ac follow that order, not numeric order.
        srce = 20 'OclR-Mid 20 --> N0L-Mid 18
        trgt = srce - 2
        PrintLine(2, "    for(i=0;i<" & b(srce) & ";i=i+4){ //n0s do this")
        PrintLine(2, "    pm=i/" & gs(srce) & "; //zero-self position MSB")
        PrintLine(2, "    n0=i/4; //AOM index... 1/4 density... 1/4 array size of AOL (all ns do)")
        PrintLine(2, "    ac[n]=0;ac[n+1]=i+levi; //init graphics indicator & set address")
        PrintLine(2, "    for(j=2;j<gui[182];j++) { //check the OutList")
        PrintLine(2, "    if(IOFB" & levl(trgt) & "[j][n0]==pm){")
        PrintLine(2, "    ac[n]++;               }} //change in memory from zero init")
        PrintLine(2, "    ac[n]=ac[n]*(255/(gui[182]-2)); //AOM color step")
        PrintLine(2, "    if(ac[n]==0){ac[n]=1;} //0 flags end-of-data")
        PrintLine(2, "    n=n+60;              } //graphics advance")
        PrintLine(2, "")
        PrintLine(2, "    levi=levi+" & b(srce) & "; //advance to next level, for setting graphics addresses")
        PrintLine(2, "")
        srce = 21 'MtrL-Mid 21 --> N0L-Rt 19
        trgt = srce - 2
        PrintLine(2, "    for(i=0;i<" & b(srce) & ";i=i+4){ //n0s do this")
        PrintLine(2, "    pm=i/" & gs(srce) & "; //zero-self position MSB")
        PrintLine(2, "    n0=i/4; //AOM index... 1/4 density... 1/4 array size of AOL (all ns do)")
        PrintLine(2, "    ac[n]=0;ac[n+1]=i+levi; //init graphics indicator & set address")
        PrintLine(2, "    for(j=2;j<gui[182];j++) { //check the OutList")
        PrintLine(2, "    if(IOFB" & levl(trgt) & "[j][n0]==pm){")
        PrintLine(2, "    ac[n]++;               }} //change in memory from zero init")
        PrintLine(2, "    ac[n]=ac[n]*(255/(gui[182]-2)); //AOM color step")
        PrintLine(2, "    if(ac[n]==0){ac[n]=1;} //0 flags end-of-data")
        PrintLine(2, "    n=n+60;              } //graphics advance")
        PrintLine(2, "")
        PrintLine(2, "    levi=levi+" & b(srce) & "; //advance to next level, for setting graphics addresses")
        PrintLine(2, "")
        ' As the last block, this one emits no levi advance, only the terminator.
        srce = 19 'SnsR-Mid 19 --> N0L-Mid 17
        trgt = srce - 2
        PrintLine(2, "    for(i=0;i<" & b(srce) & ";i=i+4){ //n0s do this")
        PrintLine(2, "    pm=i/" & gs(srce) & "; //zero-self position MSB")
        PrintLine(2, "    n0=i/4; //AOM index... 1/4 density... 1/4 array size of AOL (all ns do)")
        PrintLine(2, "    ac[n]=0;ac[n+1]=i+levi; //init graphics indicator & set address")
        PrintLine(2, "    for(j=2;j<gui[182];j++) { //check the OutList")
        PrintLine(2, "    if(IOFB" & levl(trgt) & "[j][n0]==pm){")
        PrintLine(2, "    ac[n]++;               }} //change in memory from zero init")
        PrintLine(2, "    ac[n]=ac[n]*(255/(gui[182]-2)); //AOM color step")
        PrintLine(2, "    if(ac[n]==0){ac[n]=1;} //0 flags end-of-data")
        PrintLine(2, "    n=n+60;              } //graphics advance")
        PrintLine(2, "")
        PrintLine(2, "")
        PrintLine(2, "    ac[n]=0; //end-of-graphics flag")
        PrintLine(2, "")
        PrintLine(2, "    return 0;")
        PrintLine(2, "}")
        PrintLine(2, "")
        PrintLine(2, "")
        PrintLine(2, "")
        PrintLine(2, "")

        '//TRGT 11 TRACE BACK TO PROJs ONLY...
        PrintLine(2, "extern ""C"" pascal __declspec(dllexport) long memassay11(long *gui, long *ac)")
        ' memassay11 starts addresses at levi=43008 and visits indexes 2, 6, 10, ….
        PrintLine(2, "{levi=43008;n=0; //srce starts at IN_D")
        PrintLine(2, "")
        ' No target mapping here: the array name is levl(srce) with "PROJ" appended.
        For srce = 16 To 18 'OclR-All 16-18
            PrintLine(2, "    for(i=2;i<" & b(srce) & ";i=i+4){ //n2s do this")
            PrintLine(2, "    pm=i/" & gs(srce) & "; //zero-self position MSB")
            PrintLine(2, "    n2=i/4; //AOM index... 1/4 density... 1/4 array size of AOL (all ns do)")
            PrintLine(2, "    ac[n]=0;ac[n+1]=i+levi; //init graphics indicator & set address")
            PrintLine(2, "    for(j=2;j<gui[182];j++) { //check the OutList")
            PrintLine(2, "    if(" & levl(srce) & "PROJ[j][n2]==pm){")
            PrintLine(2, "    ac[n]++;               }} //change in memory from zero init")
            PrintLine(2, "    ac[n]=ac[n]*(255/(gui[182]-2)); //AOM color step")
            PrintLine(2, "    if(ac[n]==0){ac[n]=1;} //0 flags end-of-data")
            PrintLine(2, "    n=n+60;               } //graphics advance")
            PrintLine(2, "")
            PrintLine(2, "    levi=levi+" & b(srce) & "; //advance to next level, for setting graphics addresses")
            PrintLine(2, "")
        Next srce
        ' Same 20, 21, 19 order as memassay10, so both functions lay out records alike.
        srce = 20 'OclR-Mid 20
        PrintLine(2, "    for(i=2;i<" & b(srce) & ";i=i+4){ //n2s do this")
        PrintLine(2, "    pm=i/" & gs(srce) & "; //zero-self position MSB")
        PrintLine(2, "    n2=i/4; //AOM index... 1/4 density... 1/4 array size of AOL (all ns do)")
        PrintLine(2, "    ac[n]=0;ac[n+1]=i+levi; //init graphics indicator & set address")
        PrintLine(2, "    for(j=2;j<gui[182];j++) { //check the OutList")
        PrintLine(2, "    if(" & levl(srce) & "PROJ[j][n2]==pm){")
        PrintLine(2, "    ac[n]++;               }} //change in memory from zero init")
        PrintLine(2, "    ac[n]=ac[n]*(255/(gui[182]-2)); //AOM color step")
        PrintLine(2, "    if(ac[n]==0){ac[n]=1;} //0 flags end-of-data")
        PrintLine(2, "    n=n+60;               } //graphics advance")
        PrintLine(2, "")
        PrintLine(2, "    levi=levi+" & b(srce) & "; //advance to next level, for setting graphics addresses")
        PrintLine(2, "")
        srce = 21 'MtrL-Mid 21
        PrintLine(2, "    for(i=2;i<" & b(srce) & ";i=i+4){ //n2s do this")
        PrintLine(2, "    pm=i/" & gs(srce) & "; //zero-self position MSB")
        PrintLine(2, "    n2=i/4; //AOM index... 1/4 density... 1/4 array size of AOL (all ns do)")
        PrintLine(2, "    ac[n]=0;ac[n+1]=i+levi; //init graphics indicator & set address")
        PrintLine(2, "    for(j=2;j<gui[182];j++) { //check the OutList")
        PrintLine(2, "    if(" & levl(srce) & "PROJ[j][n2]==pm){")
        PrintLine(2, "    ac[n]++;               }} //change in memory from zero init")
        PrintLine(2, "    ac[n]=ac[n]*(255/(gui[182]-2)); //AOM color step")
        PrintLine(2, "    if(ac[n]==0){ac[n]=1;} //0 flags end-of-data")
        PrintLine(2, "    n=n+60;               } //graphics advance")
        PrintLine(2, "")
        PrintLine(2, "    levi=levi+" & b(srce) & "; //advance to next level, for setting graphics addresses")
        PrintLine(2, "")
        srce = 19 'SnsR-Mid 19
        PrintLine(2, "    for(i=2;i<" & b(srce) & ";i=i+4){ //n2s do this")
        PrintLine(2, "    pm=i/" & gs(srce) & "; //zero-self position MSB")
        PrintLine(2, "    n2=i/4; //AOM index... 1/4 density... 1/4 array size of AOL (all ns do)")
        PrintLine(2, "    ac[n]=0;ac[n+1]=i+levi; //init graphics indicator & set address")
        PrintLine(2, "    for(j=2;j<gui[182];j++) { //check the OutList")
        PrintLine(2, "    if(" & levl(srce) & "PROJ[j][n2]==pm){")
        PrintLine(2, "    ac[n]++;               }} //change in memory from zero init")
        PrintLine(2, "    ac[n]=ac[n]*(255/(gui[182]-2)); //AOM color step")
        PrintLine(2, "    if(ac[n]==0){ac[n]=1;} //0 flags end-of-data")
        PrintLine(2, "    n=n+60;               } //graphics advance")
        PrintLine(2, "")
        PrintLine(2, "")
        PrintLine(2, "    ac[n]=0; //end-of-graphics flag")
        PrintLine(2, "")
        PrintLine(2, "    return 0;")
        PrintLine(2, "}")

        ' Closing number 2 flushes the output and frees the number for the next click.
        FileClose(2) 'close file
        ' Reached only when every write above succeeded.
        Label4.Text = "OK" 'and indicate end of run

	End Sub
End Class
