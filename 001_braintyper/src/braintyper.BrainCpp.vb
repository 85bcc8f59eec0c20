' Writes the C++ source file brain.cpp by printing fixed text line by line to VB file number 2 and
' mixing in text from the helper routines autosavtyp, restortyp and init. Before each helper call,
' the handler sets the shared fields a (an array length) and level (an array name). The emitted
' code contains save and restore routines that pack state into the gu and dat arrays and raw
' binary file loaders, followed by guiset and m_emset, which set up parameters and fill the AOM
' connection tables. The loops over gs and levl make one C block per array pair. The file must be
' opened first and closed last. Label2 shows OK only after FileClose.
Partial Public Class braintyper

    '###################################################################################################################
    '#############################################braintype.cpp#########################################################
    '###################################################################################################################

    Private Sub braincppType_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles braincppType.Click
        ' Clearing the label first means an OK left over from an earlier run cannot show while
        ' this run is writing. If anything below throws before the end, the label stays blank.
        Label2.Text = ""
        outpath = "brain.cpp"
        ' Output mode creates or truncates brain.cpp in the current directory. Every PrintLine
        ' below writes to this same file number 2, so the number must not already be open when the
        ' handler starts.
        FileOpen(2, outpath, OpenMode.Output)

        PrintLine(2, "//brain.cpp ACdll 6-2-04 bak225 from bak145")
        PrintLine(2, "//Bcb6 ver")
        PrintLine(2)
        PrintLine(2, "// warnings expected from compile, converting long to unsigned char")
        PrintLine(2)
        PrintLine(2, "#include <windows.h>")
        PrintLine(2, "#include ""brain.h""")
        PrintLine(2)
        PrintLine(2, "#include <stdlib.h>")
        PrintLine(2, "#include <stdio.h>")
        PrintLine(2, "#include <time.h>")
        PrintLine(2)
        PrintLine(2)
        PrintLine(2)
        PrintLine(2)

        ' The emitted autosave packs state into gu first. Slots 0–35 hold 4 arrays × 9 levels,
        ' each array 9 apart. For lvl=2, reg1 goes to gu[2], reg2 to gu[11], reg3 to gu[20] and
        ' hit to gu[29].
        PrintLine(2, "extern ""C"" pascal __declspec(dllexport) long autosave(long *gui)")
        PrintLine(2, "{ //saves most panel settings & data (long), and brain data (unchar)  separately")
        PrintLine(2, "    FILE *fp;")
        PrintLine(2, "    long i,j,k;")
        PrintLine(2)
        PrintLine(2)
        PrintLine(2, "    for(lvl=0;lvl<9;lvl++)")
        PrintLine(2, "    {")
        PrintLine(2, "        gu[lvl+0]=reg1[lvl];")
        PrintLine(2, "        gu[lvl+9]=reg2[lvl];")
        PrintLine(2, "        gu[lvl+18]=reg3[lvl];")
        PrintLine(2, "        gu[lvl+27]=hit[lvl];     // save current reg & hit#s, ea level")
        PrintLine(2, "    }")
        PrintLine(2)
        PrintLine(2, "    for(i=0;i<512;i++)")
        PrintLine(2, "    {")
        PrintLine(2, "        gu[i+36]=gui[i];        // save whole gui array, above reg & hit#s")
        PrintLine(2, "    }")
        PrintLine(2)
        ' 548 is the first free slot after the 36 level slots and the 512 gui entries (36+512).
        PrintLine(2, "    k=548;")
        PrintLine(2)
        ' j runs fastest, so KHS[j][i] lands at gu[548+4*i+j]; i=1, j=2 gives gu[554]. After
        ' 65536×4 = 262144 entries, k is 262692, which is where MSK begins. After MSK it reaches
        ' 524836.
        PrintLine(2, "    for(i=0;i<65536;i++)")
        PrintLine(2, "    {")
        PrintLine(2, "        for(j=0;j<4;j++)")
        PrintLine(2, "        {")
        ' TAB(46) moves the output to column 46, so the trailing C comment lines up across the
        ' emitted lines.
        PrintLine(2, "            gu[k]=KHS[j][i];", TAB(46), "//save KHS data to gu array")
        PrintLine(2, "            k++;")
        PrintLine(2, "        }")
        PrintLine(2, "    }")
        PrintLine(2)
        PrintLine(2, "    for(i=0;i<65536;i++)")
        PrintLine(2, "    {")
        PrintLine(2, "        for(j=0;j<4;j++)")
        PrintLine(2, "        {")
        PrintLine(2, "            gu[k]=MSK[j][i];", TAB(46), "//save MSK data to gu array")
        PrintLine(2, "            k++;")
        PrintLine(2, "        }")
        PrintLine(2, "    }")
        PrintLine(2)
        PrintLine(2, "    k=0; //done with gu array; init k for dat array")
        PrintLine(2)
        ' Each main array gets one call at its full length, then nine calls at a quarter of that
        ' length, one per levl suffix. For IN_A, 1024 becomes 1024/4 = 256 for IN_A plus each
        ' levl(0..8). The sequence of level names and sizes here sets the order in which dat is
        ' filled.
        a = 1024
        level = "IN_A"
        autosavtyp()
        a = a / 4
        For i = 0 To 8
            level = "IN_A" & levl(i)
            autosavtyp()
        Next i
        a = 1024
        level = "OUTA"
        autosavtyp()
        a = a / 4
        For i = 0 To 8
            level = "OUTA" & levl(i)
            autosavtyp()
        Next i

        a = 4096
        level = "IN_B"
        autosavtyp()
        a = a / 4
        For i = 0 To 8
            level = "IN_B" & levl(i)
            autosavtyp()
        Next i
        a = 4096
        level = "OUTB"
        autosavtyp()
        a = a / 4
        For i = 0 To 8
            level = "OUTB" & levl(i)
            autosavtyp()
        Next i
        a = 16384
        level = "IN_C"
        autosavtyp()
        a = a / 4
        For i = 0 To 8
            level = "IN_C" & levl(i)
            autosavtyp()
        Next i
        a = 16384
        level = "OUTC"
        autosavtyp()
        a = a / 4
        For i = 0 To 8
            level = "OUTC" & levl(i)
            autosavtyp()
        Next i

        a = 65536
        level = "IN_D"
        autosavtyp()
        a = a / 4
        For i = 0 To 8
            level = "IN_D" & levl(i)
            autosavtyp()
        Next i
        a = 65536
        level = "OUTD"
        autosavtyp()
        a = a / 4
        For i = 0 To 8
            level = "OUTD" & levl(i)
            autosavtyp()
        Next i
        a = 65536
        level = "ASSC"
        autosavtyp()
        a = a / 4
        For i = 0 To 8
            level = "ASSC" & levl(i)
            autosavtyp()
        Next i

        ' The IOFB entries get a single call each at a fixed length, with no per-level sublists.
        a = 1024
        level = "IOFBIN_A"
        autosavtyp()
        a = 1024
        level = "IOFBOUTA"
        autosavtyp()
        a = 4096
        level = "IOFBIN_B"
        autosavtyp()
        a = 4096
        level = "IOFBOUTB"
        autosavtyp()
        a = 16384
        level = "IOFBIN_C"
        autosavtyp()
        a = 16384
        level = "IOFBOUTC"
        autosavtyp()

        a = 4096
        level = "IOFBIN_D"
        autosavtyp()
        a = 4096
        level = "IOFBOUTD"
        autosavtyp()
        a = 4096
        level = "IOFBIHI1"
        autosavtyp()
        a = 4096
        level = "IOFBOHI1"
        autosavtyp()

        ' The PROJ arrays are handled the same way: one call each, with its size set just before.
        a = 16384
        level = "IN_DPROJ"
        autosavtyp()
        a = 16384
        level = "OUTDPROJ"
        autosavtyp()
        a = 4096
        level = "IHI1PROJ"
        autosavtyp()
        a = 4096
        level = "OHI1PROJ"
        autosavtyp()
        a = 4096
        level = "IHI2PROJ"
        autosavtyp()
        a = 4096
        level = "OHI2PROJ"
        autosavtyp()
        PrintLine(2)
        PrintLine(2)
        ' Each file is opened only after all packing is done. A failure on autodat.gui returns 1
        ' before dat is written.
        PrintLine(2, "    if((fp=fopen(""autodat.gui"",""wb""))!=NULL)") '"wb" to force "b" binary file type, vs ascii
        PrintLine(2, "    {")
        PrintLine(2, "        fwrite(gu,sizeof(gu),1,fp);")
        PrintLine(2, "        fclose(fp);")
        PrintLine(2, "    }")
        PrintLine(2, "    else return 1;")
        PrintLine(2)
        ' If this open fails, autodat.gui has already been written, so a return of 2 leaves the
        ' two files out of step.
        PrintLine(2, "    if((fp=fopen(""autodat.dat"",""wb""))!=NULL)")
        PrintLine(2, "    {")
        PrintLine(2, "        fwrite(dat,sizeof(dat),1,fp);")
        PrintLine(2, "        fclose(fp);")
        PrintLine(2, "    }")
        PrintLine(2, "    else return 2;")
        PrintLine(2)
        PrintLine(2)
        PrintLine(2, "    return 0;")
        PrintLine(2, "}")
        PrintLine(2)
        PrintLine(2)
        PrintLine(2)
        PrintLine(2)
        PrintLine(2)
        PrintLine(2)
        ' The emitted restoras reverses autosave. It reads both files first, then unpacks gu into
        ' the level arrays, gui, KHS and MSK. If the dat read fails, gu is already overwritten but
        ' nothing has been unpacked.
        PrintLine(2, "extern ""C"" pascal __declspec(dllexport) long restoras(long *gui)")
        PrintLine(2, "{")
        PrintLine(2, "    FILE *fp;")
        PrintLine(2, "    long i,j,k;")
        PrintLine(2)
        PrintLine(2)
        PrintLine(2, "    if((fp=fopen(""autodat.gui"",""rb""))!=NULL)")
        PrintLine(2, "    {")
        PrintLine(2, "        fread(gu,sizeof(gu),1,fp);")
        PrintLine(2, "        fclose(fp);")
        PrintLine(2, "    }")
        PrintLine(2, "    else return 1;")
        PrintLine(2)
        PrintLine(2, "    if((fp=fopen(""autodat.dat"",""rb""))!=NULL)")
        PrintLine(2, "    {")
        PrintLine(2, "        fread(dat,sizeof(dat),1,fp);")
        PrintLine(2, "        fclose(fp);")
        PrintLine(2, "    }")
        PrintLine(2, "    else return 2;")
        PrintLine(2)
        PrintLine(2)
        ' These offsets must match the ones autosave writes: reg1 at +0, reg2 at +9, reg3 at +18
        ' and hit at +27.
        PrintLine(2, "    for(lvl=0;lvl<9;lvl++)")
        PrintLine(2, "    {")
        PrintLine(2, "        reg1[lvl]=gu[lvl+0];")
        PrintLine(2, "        reg2[lvl]=gu[lvl+9];")
        PrintLine(2, "        reg3[lvl]=gu[lvl+18];")
        PrintLine(2, "        hit[lvl]=gu[lvl+27];     // restore current reg & hit#s, ea level")
        PrintLine(2, "    }")
        PrintLine(2)
        PrintLine(2, "    for(i=0;i<512;i++)")
        PrintLine(2, "    {")
        PrintLine(2, "        gui[i]=gu[i+36];        // restore whole gui array, from above reg & hit#s")
        PrintLine(2, "    }")
        PrintLine(2)
        ' The restore walks k from 548 in the same i-outer, j-inner order as autosave. Any change
        ' to the save layout needs the same change here.
        PrintLine(2, "    k=548;")
        PrintLine(2)
        PrintLine(2, "    for(i=0;i<65536;i++)")
        PrintLine(2, "    {")
        PrintLine(2, "        for(j=0;j<4;j++)")
        PrintLine(2, "        {")
        PrintLine(2, "            KHS[j][i]=gu[k];", TAB(46), "//load data from gu array")
        PrintLine(2, "            k++;")
        PrintLine(2, "        }")
        PrintLine(2, "    }")
        PrintLine(2)
        PrintLine(2, "    for(i=0;i<65536;i++)")
        PrintLine(2, "    {")
        PrintLine(2, "        for(j=0;j<4;j++)")
        PrintLine(2, "        {")
        PrintLine(2, "            MSK[j][i]=gu[k];", TAB(46), "//load data from gu array")
        PrintLine(2, "            k++;")
        PrintLine(2, "        }")
        PrintLine(2, "    }")
        PrintLine(2)
        PrintLine(2, "    k=0; //done with gu array; init k for dat array")
        PrintLine(2)
        ' This restore sequence copies the autosave sequence call for call, with the same a and
        ' level values in the same order. It has to stay that way so each array reads back the
        ' part of dat it was saved to.
        a = 1024
        level = "IN_A"
        restortyp()
        a = a / 4
        For i = 0 To 8
            level = "IN_A" & levl(i)
            restortyp()
        Next i
        a = 1024
        level = "OUTA"
        restortyp()
        a = a / 4
        For i = 0 To 8
            level = "OUTA" & levl(i)
            restortyp()
        Next i

        a = 4096
        level = "IN_B"
        restortyp()
        a = a / 4
        For i = 0 To 8
            level = "IN_B" & levl(i)
            restortyp()
        Next i
        a = 4096
        level = "OUTB"
        restortyp()
        a = a / 4
        For i = 0 To 8
            level = "OUTB" & levl(i)
            restortyp()
        Next i
        a = 16384
        level = "IN_C"
        restortyp()
        a = a / 4
        For i = 0 To 8
            level = "IN_C" & levl(i)
            restortyp()
        Next i
        a = 16384
        level = "OUTC"
        restortyp()
        a = a / 4
        For i = 0 To 8
            level = "OUTC" & levl(i)
            restortyp()
        Next i

        a = 65536
        level = "IN_D"
        restortyp()
        a = a / 4
        For i = 0 To 8
            level = "IN_D" & levl(i)
            restortyp()
        Next i
        a = 65536
        level = "OUTD"
        restortyp()
        a = a / 4
        For i = 0 To 8
            level = "OUTD" & levl(i)
            restortyp()
        Next i
        a = 65536
        level = "ASSC"
        restortyp()
        a = a / 4
        For i = 0 To 8
            level = "ASSC" & levl(i)
            restortyp()
        Next i

        a = 1024
        level = "IOFBIN_A"
        restortyp()
        a = 1024
        level = "IOFBOUTA"
        restortyp()
        a = 4096
        level = "IOFBIN_B"
        restortyp()
        a = 4096
        level = "IOFBOUTB"
        restortyp()
        a = 16384
        level = "IOFBIN_C"
        restortyp()
        a = 16384
        level = "IOFBOUTC"
        restortyp()

        a = 4096
        level = "IOFBIN_D"
        restortyp()
        a = 4096
        level = "IOFBOUTD"
        restortyp()
        a = 4096
        level = "IOFBIHI1"
        restortyp()
        a = 4096
        level = "IOFBOHI1"
        restortyp()

        a = 16384
        level = "IN_DPROJ"
        restortyp()
        a = 16384
        level = "OUTDPROJ"
        restortyp()
        a = 4096
        level = "IHI1PROJ"
        restortyp()
        a = 4096
        level = "OHI1PROJ"
        restortyp()
        a = 4096
        level = "IHI2PROJ"
        restortyp()
        a = 4096
        level = "OHI2PROJ"
        restortyp()

        PrintLine(2)
        PrintLine(2, "    return 0;")
        PrintLine(2, "}")
        PrintLine(2)
        PrintLine(2)
        PrintLine(2)
        PrintLine(2)
        PrintLine(2)
        PrintLine(2)
        PrintLine(2)
        PrintLine(2)
        ' The four emitted file routines move a fixed number of raw bytes (12288000 for dFt,
        ' 102400000 for vc) between a named file and the caller's buffer. The buffer must be at
        ' least that large. They return 1 when the file cannot be opened and 0 otherwise.
        PrintLine(2, "extern ""C"" pascal __declspec(dllexport) long dFtSave(char *dFtName, unsigned char *dFtSav)")
        PrintLine(2, "{ //saves *.dft files to current dir")
        PrintLine(2, "    FILE *fp;")
        PrintLine(2)
        PrintLine(2)
        PrintLine(2, "    if((fp=fopen(dFtName,""wb""))!=NULL)")
        PrintLine(2, "    {")
        PrintLine(2, "        fwrite(dFtSav,12288000,1,fp);")
        PrintLine(2, "        fclose(fp);")
        PrintLine(2, "    }")
        PrintLine(2, "    else return 1;")
        PrintLine(2)
        PrintLine(2)
        PrintLine(2, "    return 0;")
        PrintLine(2, "}")
        PrintLine(2)
        PrintLine(2)
        PrintLine(2)
        PrintLine(2, "extern ""C"" pascal __declspec(dllexport) long dFtLoad(char *dFtName, unsigned char *dFtSav)")
        PrintLine(2, "{")
        PrintLine(2, "    FILE *fp;")
        PrintLine(2)
        PrintLine(2)
        PrintLine(2, "    if((fp=fopen(dFtName,""rb""))!=NULL)")
        PrintLine(2, "    {")
        PrintLine(2, "        fread(dFtSav,12288000,1,fp);")
        PrintLine(2, "        fclose(fp);")
        PrintLine(2, "    }")
        PrintLine(2, "    else return 1;")
        PrintLine(2)
        PrintLine(2)
        PrintLine(2, "    return 0;")
        PrintLine(2, "}")
        PrintLine(2)
        PrintLine(2)
        PrintLine(2)
        PrintLine(2)
        PrintLine(2)
        PrintLine(2, "extern ""C"" pascal __declspec(dllexport) long vcSave(char *vcName, unsigned char *vcSav)")
        PrintLine(2, "{ //saves *.ift files to current dir")
        PrintLine(2, "    FILE *fp;")
        PrintLine(2)
        PrintLine(2)
        PrintLine(2, "    if((fp=fopen(vcName,""wb""))!=NULL)")
        PrintLine(2, "    {")
        PrintLine(2, "        fwrite(vcSav,102400000,1,fp);")
        PrintLine(2, "        fclose(fp);")
        PrintLine(2, "    }")
        PrintLine(2, "    else return 1;")
        PrintLine(2)
        PrintLine(2)
        PrintLine(2, "    return 0;")
        PrintLine(2, "}")
        PrintLine(2)
        PrintLine(2)
        PrintLine(2)
        PrintLine(2, "extern ""C"" pascal __declspec(dllexport) long vcLoad(char *vcName, unsigned char *vcSav)")
        PrintLine(2, "{")
        PrintLine(2, "    FILE *fp;")
        PrintLine(2)
        PrintLine(2)
        PrintLine(2, "    if((fp=fopen(vcName,""rb""))!=NULL)")
        PrintLine(2, "    {")
        PrintLine(2, "        fread(vcSav,102400000,1,fp);")
        PrintLine(2, "        fclose(fp);")
        PrintLine(2, "    }")
        PrintLine(2, "    else return 1;")
        PrintLine(2)
        PrintLine(2)
        PrintLine(2, "    return 0;")
        PrintLine(2, "}")
        PrintLine(2)
        PrintLine(2)
        PrintLine(2)
        ' The emitted guiset copies three parameter blocks of 9 from gui: 72–80 into slprst, 81–89
        ' into hitmax and 90–98 into hot. It reseeds rand from the clock only when gui[99] is 1.
        ' Otherwise rand keeps the sequence it already has.
        PrintLine(2, "extern ""C"" pascal __declspec(dllexport) long guiset(long *gui)")
        PrintLine(2, "{")
        PrintLine(2, "    for(lvl=0;lvl<9;lvl++)")
        PrintLine(2, "    {")
        PrintLine(2, "        slprst[lvl]=gui[lvl+72];    // gui[] set in vb")
        PrintLine(2, "        hitmax[lvl]=gui[lvl+81];    //  """)
        PrintLine(2, "        hot[lvl]=gui[lvl+90];       //  ""   set activity level targets")
        PrintLine(2, "    }")
        PrintLine(2)
        PrintLine(2, "    if(gui[99]==1){srand( (unsigned)time( NULL ) );}")
        PrintLine(2)
        ' Only rows 11 to 15 of ts are filled, 16 entries each. Rows 13 to 15 are set entirely to
        ' 0.
        PrintLine(2, "    tsi=0; //init index; set up temporal data arrays, 0=silence")
        PrintLine(2)
        PrintLine(2, "    ts[11][0]=128;ts[11][1]=123;ts[11][2]=118;ts[11][3]=123;")
        PrintLine(2, "    ts[11][4]=128;ts[11][5]=0;ts[11][6]=128;ts[11][7]=0;")
        PrintLine(2, "    ts[11][8]=128;ts[11][9]=128;ts[11][10]=0;ts[11][11]=0;")
        PrintLine(2, "    ts[11][12]=0;ts[11][13]=0;ts[11][14]=0;ts[11][15]=0;")
        PrintLine(2)
        PrintLine(2, "    ts[12][0]=118;ts[12][1]=0;ts[12][2]=118;ts[12][3]=0;")
        PrintLine(2, "    ts[12][4]=118;ts[12][5]=0;ts[12][6]=106;ts[12][7]=0;")
        PrintLine(2, "    ts[12][8]=111;ts[12][9]=0;ts[12][10]=111;ts[12][11]=0;")
        PrintLine(2, "    ts[12][12]=106;ts[12][13]=106;ts[12][14]=0;ts[12][15]=0;")
        PrintLine(2)
        PrintLine(2, "    ts[13][0]=0;ts[13][1]=0;ts[13][2]=0;ts[13][3]=0;")
        PrintLine(2, "    ts[13][4]=0;ts[13][5]=0;ts[13][6]=0;ts[13][7]=0;")
        PrintLine(2, "    ts[13][8]=0;ts[13][9]=0;ts[13][10]=0;ts[13][11]=0;")
        PrintLine(2, "    ts[13][12]=0;ts[13][13]=0;ts[13][14]=0;ts[13][15]=0;")
        PrintLine(2)
        PrintLine(2, "    ts[14][0]=0;ts[14][1]=0;ts[14][2]=0;ts[14][3]=0;")
        PrintLine(2, "    ts[14][4]=0;ts[14][5]=0;ts[14][6]=0;ts[14][7]=0;")
        PrintLine(2, "    ts[14][8]=0;ts[14][9]=0;ts[14][10]=0;ts[14][11]=0;")
        PrintLine(2, "    ts[14][12]=0;ts[14][13]=0;ts[14][14]=0;ts[14][15]=0;")
        PrintLine(2)
        PrintLine(2, "    ts[15][0]=0;ts[15][1]=0;ts[15][2]=0;ts[15][3]=0;")
        PrintLine(2, "    ts[15][4]=0;ts[15][5]=0;ts[15][6]=0;ts[15][7]=0;")
        PrintLine(2, "    ts[15][8]=0;ts[15][9]=0;ts[15][10]=0;ts[15][11]=0;")
        PrintLine(2, "    ts[15][12]=0;ts[15][13]=0;ts[15][14]=0;ts[15][15]=0;")
        PrintLine(2)
        PrintLine(2, "    return 0;")
        PrintLine(2, "}")
        PrintLine(2)
        PrintLine(2)
        PrintLine(2)
        PrintLine(2)
        PrintLine(2)
        PrintLine(2)
        ' The emitted m_emset resets every level: reg1, reg2 and reg3 to 8, hit to 1 and count to
        ' 0. It reloads the same gui parameter blocks as guiset and reads rasm from gui[172]. The
        ' AOM offset and retry tests below use rasm.
        PrintLine(2, "extern ""C"" pascal __declspec(dllexport) long m_emset(long *gui)")
        PrintLine(2, "{")
        PrintLine(2, "    long i,j,m,rasm,n0,n2,n3,pm,temp;")
        PrintLine(2, "    unsigned char k,p,om;")
        PrintLine(2, "    rasm=gui[172];")
        PrintLine(2)
        PrintLine(2)
        PrintLine(2, "    for(lvl=0;lvl<9;lvl++)")
        PrintLine(2, "    {")
        PrintLine(2, "        reg1[lvl]=8;")
        PrintLine(2, "        reg2[lvl]=8;")
        PrintLine(2, "        reg3[lvl]=8;")
        PrintLine(2, "        hit[lvl]=1;")
        PrintLine(2)
        PrintLine(2, "        slprst[lvl]=gui[lvl+72];    // gui[] set in vb")
        PrintLine(2, "        hitmax[lvl]=gui[lvl+81];    //  """)
        PrintLine(2)
        PrintLine(2, "        count[lvl]=0;               //      clr level reg activity counters")
        PrintLine(2, "        hot[lvl]=gui[lvl+90];       //  ""   set 0.5% activity level")
        PrintLine(2, "    }")
        PrintLine(2)
        PrintLine(2)
        ' Seeding happens before any rand() call in the AOM loops, so gui[99]=1 gives different
        ' tables on each run.
        PrintLine(2, "    if(gui[99]==1){srand( (unsigned)time( NULL ) );}")
        PrintLine(2)
        PrintLine(2)
        ' lp is set to 1 once before the init calls below, and this handler does not change it
        ' again.
        lp = 1
        ' Only the nine whole-level arrays get init calls here. The IOFB and PROJ tables are
        ' filled by the emitted AOM loops that follow.
        a = 1024
        level = "IN_A"
        init()
        a = 1024
        level = "OUTA"
        init()
        a = 4096
        level = "IN_B"
        init()
        a = 4096
        level = "OUTB"
        init()
        a = 16384
        level = "IN_C"
        init()
        a = 16384
        level = "OUTC"
        init()
        a = 65536
        level = "IN_D"
        init()
        a = 65536
        level = "OUTD"
        init()
        a = 65536
        level = "ASSC"
        init()
        PrintLine(2)
        PrintLine(2, "//n3 global AOM array INIT n3 -> n3")
        PrintLine(2)
        ' 9×9 pairs emit 81 separate C loop blocks, each for the array named by levl(srce) joined
        ' to levl(trgt). The srce and trgt digits appended to the goto label keep every label
        ' unique, which C requires within one function.
        For srce = 0 To 8
            For trgt = 0 To 8
                PrintLine(2, "    for(pm=0;pm<256;pm++) //AOM array INIT: aom index & target offsets; zero/rnd blank OutList")
                ' In VB, gs(srce)/4 is a Double. & writes it without a decimal point only when
                ' gs(srce) is a multiple of 4, and the emitted C needs an integer literal here.
                PrintLine(2, "    { for(n3=0;n3<" & gs(srce) / 4 & ";n3++)")
                ' Row 0 holds pm-8 as the index. Each pm owns a contiguous run of gs(srce)/4
                ' columns starting at pm*gs(srce)/4, and n3 selects within that run.
                PrintLine(2, "        { ", levl(srce) & levl(trgt), "[0][(pm*" & gs(srce) / 4 & ")+n3]=pm-8; //index")
                ' temp scales n3 from the source size to the target size. om=4*temp+3 then points
                ' at slot 3 of that target group and is stepped back by 4 when it falls on rasm-1.
                ' For example, with a target twice the source, n3=10 gives temp=20 and om=83; with
                ' rasm=7, 83%7=6, so om becomes 79. om is unsigned char, so the value is kept
                ' modulo 256.
                PrintLine(2, "          temp=(n3*" & gs(trgt) & ")/" & gs(srce) & "; om=(4*temp)+3; if(om%rasm==rasm-1){om=om-4;} //avoid all k's hit RAS")
                PrintLine(2, "          ", levl(srce) & levl(trgt), "[1][(pm*" & gs(srce) / 4 & ")+n3]=om; //offset")
                ' Rows 2 to 31 give 30 output slots per column. Rows 0 and 1 are already taken by
                ' the index and the offset.
                PrintLine(2, "          for(j=2;j<32;j++){ //init AOM itsOuts to zero/rnd blank")
                ' gui[250] chooses the fill. At 0, each slot draws random values until one passes
                ' every check. Any other value puts pm itself in all 30 slots.
                PrintLine(2, "          if(gui[250]==0)")
                PrintLine(2, "          {")
                PrintLine(2, "loopaomglobal" & srce & trgt & ":")
                PrintLine(2, "            k=rand()/128; //32767/128=255max; //pseudornd OK for now")
                ' A draw is rejected and redrawn when its target position (k*target size + om)
                ' lands on rasm-1 modulo rasm.
                PrintLine(2, "            if(((k*" & gs(trgt) & ")+om)%rasm==rasm-1){goto loopaomglobal" & srce & trgt & ";} //AOM no hit RAS Ns")
                ' srce and trgt are printed as literal numbers, so the test reads, for example,
                ' 3==3 on diagonal pairs and 3==4 elsewhere. The no-self check therefore only
                ' takes effect when source and target are the same level.
                PrintLine(2, "            if(" & srce & "==" & trgt & " && k==pm){goto loopaomglobal" & srce & trgt & ";} //no hit self")
                ' Each new k is compared with the slots already filled in this column (2 to j-1).
                ' Any match jumps back for a fresh draw, so the 30 outputs stay distinct.
                PrintLine(2, "            for(m=2;m<j;m++) //no duplicate hits")
                PrintLine(2, "              {if(", levl(srce) & levl(trgt), "[m][(pm*" & gs(srce) / 4 & ")+n3]==k){goto loopaomglobal" & srce & trgt & ";}}")
                PrintLine(2, "          }")
                PrintLine(2, "          else")
                PrintLine(2, "          {")
                PrintLine(2, "              k=pm; //zero init option selected for AOM n3 global (self=zero)")
                PrintLine(2, "          }")
                PrintLine(2, "            ", levl(srce) & levl(trgt), "[j][(pm*" & gs(srce) / 4 & ")+n3]=k; //OK rnd/zero AOM")
                PrintLine(2, "    }   }                  }")
            Next trgt
        Next srce
        PrintLine(2)
        PrintLine(2, "//n0 AOM -1FB array INIT  n0 -> n1")
        PrintLine(2)
        ' The IOFB tables pair each source 2–7 with the level two below it. For example, srce 2
        ' fills IOFB plus levl(0), sized by gs(2). They use offset slot +1 and avoid rasm-3
        ' instead of rasm-1, and their fill choice is read from gui[251].
        For srce = 2 To 7
            trgt = srce - 2
            PrintLine(2, "    for(pm=0;pm<256;pm++) //AOM array INIT: aom index & target offsets; zero/rnd blank OutList")
            PrintLine(2, "    { for(n0=0;n0<" & gs(srce) / 4 & ";n0++)")
            PrintLine(2, "        { IOFB" & levl(trgt) & "[0][(pm*" & gs(srce) / 4 & ")+n0]=pm-8; //index")
            PrintLine(2, "          temp=(n0*" & gs(trgt) & ")/" & gs(srce) & "; om=(4*temp)+1; if(om%rasm==rasm-3){om=om-4;} //avoid all k's hit RAS")
            PrintLine(2, "          IOFB" & levl(trgt) & "[1][(pm*" & gs(srce) / 4 & ")+n0]=om; //offset")
            PrintLine(2, "          for(j=2;j<32;j++){ //init AOM itsOuts to zero/rnd blank")
            PrintLine(2, "          if(gui[251]==0)")
            PrintLine(2, "          {")
            ' Unlike the global loops, these have no self check, only the position check and the
            ' duplicate check. The label carries srce alone, which is still unique here because
            ' srce runs over distinct values in this loop and in the 18–21 loop.
            PrintLine(2, "loopaomiofb" & srce & ":")
            PrintLine(2, "            k=rand()/128; //32767/128=255max; //pseudornd OK for now")
            PrintLine(2, "            if(((k*" & gs(trgt) & ")+om)%rasm==rasm-3){goto loopaomiofb" & srce & ";} //AOM no hit RAS Ns")
            PrintLine(2, "            for(m=2;m<j;m++) //no duplicate hits")
            PrintLine(2, "              {if(IOFB" & levl(trgt) & "[m][(pm*" & gs(srce) / 4 & ")+n0]==k){goto loopaomiofb" & srce & ";}}")
            PrintLine(2, "          }")
            PrintLine(2, "          else")
            PrintLine(2, "          {")
            PrintLine(2, "              k=pm; //zero init option selected for AOM else (self=zero)")
            PrintLine(2, "          }")
            PrintLine(2, "            IOFB" & levl(trgt) & "[j][(pm*" & gs(srce) / 4 & ")+n0]=k; //OK rnd/zero AOM")
            PrintLine(2, "    }   }                  }")
        Next srce
        ' The same IOFB pattern is used for sources 18–21, each paired with target srce-2 (16–19).
        ' The labels loopaomiofb18 to loopaomiofb21 cannot clash with 2 to 7 from the loop above.
        For srce = 18 To 21
            trgt = srce - 2
            PrintLine(2, "    for(pm=0;pm<256;pm++) //AOM array INIT: aom index & target offsets; zero/rnd blank OutList")
            PrintLine(2, "    { for(n0=0;n0<" & gs(srce) / 4 & ";n0++)")
            PrintLine(2, "        { IOFB" & levl(trgt) & "[0][(pm*" & gs(srce) / 4 & ")+n0]=pm-8; //index")
            PrintLine(2, "          temp=(n0*" & gs(trgt) & ")/" & gs(srce) & "; om=(4*temp)+1; if(om%rasm==rasm-3){om=om-4;} //avoid all k's hit RAS")
            PrintLine(2, "          IOFB" & levl(trgt) & "[1][(pm*" & gs(srce) / 4 & ")+n0]=om; //offset")
            PrintLine(2, "          for(j=2;j<32;j++){ //init AOM itsOuts to zero/rnd blank")
            PrintLine(2, "          if(gui[251]==0)")
            PrintLine(2, "          {")
            PrintLine(2, "loopaomiofb" & srce & ":")
            PrintLine(2, "            k=rand()/128; //32767/128=255max; //pseudornd OK for now")
            PrintLine(2, "            if(((k*" & gs(trgt) & ")+om)%rasm==rasm-3){goto loopaomiofb" & srce & ";} //AOM no hit RAS Ns")
            PrintLine(2, "            for(m=2;m<j;m++) //no duplicate hits")
            PrintLine(2, "              {if(IOFB" & levl(trgt) & "[m][(pm*" & gs(srce) / 4 & ")+n0]==k){goto loopaomiofb" & srce & ";}}")
            PrintLine(2, "          }")
            PrintLine(2, "          else")
            PrintLine(2, "          {")
            PrintLine(2, "              k=pm; //zero init option selected for AOM else (self=zero)")
            PrintLine(2, "          }")
            PrintLine(2, "            IOFB" & levl(trgt) & "[j][(pm*" & gs(srce) / 4 & ")+n0]=k; //OK rnd/zero AOM")
            PrintLine(2, "    }   }                  }")
        Next srce
        PrintLine(2)
        PrintLine(2, "//n2 AOM +1 projection array INIT  n2 -> n0")
        PrintLine(2)
        ' The projection tables run the other way: source 16–19 points up to srce+2. They use
        ' offset slot +0 and apply only the duplicate check, so a draw is never rejected for its
        ' target position.
        For srce = 16 To 19 Step 1 '+1 PROJ items: idc in/out prj
            trgt = srce + 2
            PrintLine(2, "    for(pm=0;pm<256;pm++) //AOM array INIT: aom index & target offsets; zero/rnd blank OutList")
            PrintLine(2, "    { for(n2=0;n2<" & gs(srce) / 4 & ";n2++)")
            PrintLine(2, "        { " & levl(srce) & "PROJ[0][(pm*" & gs(srce) / 4 & ")+n2]=pm-8; //index")
            PrintLine(2, "          temp=(n2*" & gs(trgt) & ")/" & gs(srce) & "; om=(4*temp)+0;")
            PrintLine(2, "          " & levl(srce) & "PROJ[1][(pm*" & gs(srce) / 4 & ")+n2]=om; //offset")
            PrintLine(2, "          for(j=2;j<32;j++){ //init AOM itsOuts to zero/rnd blank")
            PrintLine(2, "          if(gui[251]==0)")
            PrintLine(2, "          {")
            PrintLine(2, "loopaomproj" & srce & ":")
            PrintLine(2, "            k=rand()/128; //32767/128=255max; //pseudornd OK for now")
            PrintLine(2, "            for(m=2;m<j;m++) //no duplicate hits")
            PrintLine(2, "              {if(" & levl(srce) & "PROJ[m][(pm*" & gs(srce) / 4 & ")+n2]==k){goto loopaomproj" & srce & ";}}")
            PrintLine(2, "          }")
            PrintLine(2, "          else")
            PrintLine(2, "          {")
            PrintLine(2, "              k=pm; //zero init option selected for AOM else (self=zero)")
            PrintLine(2, "          }")
            PrintLine(2, "            " & levl(srce) & "PROJ[j][(pm*" & gs(srce) / 4 & ")+n2]=k; //OK rnd/zero AOM")
            PrintLine(2, "    }   }                  }")
        Next srce
        PrintLine(2)
        PrintLine(2, "//H2 AOM projection array INIT  IH2 <-> OH2, n2 -> n3")
        PrintLine(2)
        ' Sources 20 and 21 project onto each other instead of following the +2 rule. They go back
        ' to the +3 offset and the rasm-1 avoidance used by the global tables.
        srce = 20 : trgt = 21
        PrintLine(2, "    for(pm=0;pm<256;pm++) //AOM array INIT: aom index & target offsets; zero/rnd blank OutList")
        PrintLine(2, "    { for(n2=0;n2<" & gs(srce) / 4 & ";n2++)")
        PrintLine(2, "        { " & levl(srce) & "PROJ[0][(pm*" & gs(srce) / 4 & ")+n2]=pm-8; //index")
        PrintLine(2, "          temp=(n2*" & gs(trgt) & ")/" & gs(srce) & "; om=(4*temp)+3; if(om%rasm==rasm-1){om=om-4;} //avoid all k's hit RAS")
        PrintLine(2, "          " & levl(srce) & "PROJ[1][(pm*" & gs(srce) / 4 & ")+n2]=om; //offset")
        PrintLine(2, "          for(j=2;j<32;j++){ //init AOM itsOuts to zero/rnd blank")
        PrintLine(2, "          if(gui[251]==0)")
        PrintLine(2, "          {")
        PrintLine(2, "loopaomproj" & srce & ":")
        PrintLine(2, "            k=rand()/128; //32767/128=255max; //pseudornd OK for now")
        PrintLine(2, "            if(((k*" & gs(trgt) & ")+om)%rasm==rasm-1){goto loopaomproj" & srce & ";} //AOM no hit RAS Ns")
        PrintLine(2, "            for(m=2;m<j;m++) //no duplicate hits")
        PrintLine(2, "              {if(" & levl(srce) & "PROJ[m][(pm*" & gs(srce) / 4 & ")+n2]==k){goto loopaomproj" & srce & ";}}")
        PrintLine(2, "          }")
        PrintLine(2, "          else")
        PrintLine(2, "          {")
        PrintLine(2, "              k=pm; //zero init option selected for AOM else (self=zero)")
        PrintLine(2, "          }")
        PrintLine(2, "            " & levl(srce) & "PROJ[j][(pm*" & gs(srce) / 4 & ")+n2]=k; //OK rnd/zero AOM")
        PrintLine(2, "    }   }                  }")
        ' This mirror block swaps the two roles. Its label ends in 21, so it stays distinct from
        ' the block above.
        srce = 21 : trgt = 20
        PrintLine(2, "    for(pm=0;pm<256;pm++) //AOM array INIT: aom index & target offsets; zero/rnd blank OutList")
        PrintLine(2, "    { for(n2=0;n2<" & gs(srce) / 4 & ";n2++)")
        PrintLine(2, "        { " & levl(srce) & "PROJ[0][(pm*" & gs(srce) / 4 & ")+n2]=pm-8; //index")
        PrintLine(2, "          temp=(n2*" & gs(trgt) & ")/" & gs(srce) & "; om=(4*temp)+3; if(om%rasm==rasm-1){om=om-4;} //avoid all k's hit RAS")
        PrintLine(2, "          " & levl(srce) & "PROJ[1][(pm*" & gs(srce) / 4 & ")+n2]=om; //offset")
        PrintLine(2, "          for(j=2;j<32;j++){ //init AOM itsOuts to zero/rnd blank")
        PrintLine(2, "          if(gui[251]==0)")
        PrintLine(2, "          {")
        PrintLine(2, "loopaomproj" & srce & ":")
        PrintLine(2, "            k=rand()/128; //32767/128=255max; //pseudornd OK for now")
        PrintLine(2, "            if(((k*" & gs(trgt) & ")+om)%rasm==rasm-1){goto loopaomproj" & srce & ";} //AOM no hit RAS Ns")
        PrintLine(2, "            for(m=2;m<j;m++) //no duplicate hits")
        PrintLine(2, "              {if(" & levl(srce) & "PROJ[m][(pm*" & gs(srce) / 4 & ")+n2]==k){goto loopaomproj" & srce & ";}}")
        PrintLine(2, "          }")
        PrintLine(2, "          else")
        PrintLine(2, "          {")
        PrintLine(2, "              k=pm; //zero init option selected for AOM else (self=zero)")
        PrintLine(2, "          }")
        PrintLine(2, "            " & levl(srce) & "PROJ[j][(pm*" & gs(srce) / 4 & ")+n2]=k; //OK rnd/zero AOM")
        PrintLine(2, "    }   }                  }")
        PrintLine(2)
        PrintLine(2)
        PrintLine(2, "    return 0;")
        PrintLine(2, "}")
        PrintLine(2)
        PrintLine(2)
        PrintLine(2)
        PrintLine(2)
        PrintLine(2)
        PrintLine(2)
        ' Closing flushes everything written through file number 2. Only after that does the label
        ' show that the file is complete.
        FileClose(2) 'close braincpp save file
        Label2.Text = "OK" 'indicate save completed
    End Sub
    '###################################################################################################################
    '###################################################################################################################

End Class
