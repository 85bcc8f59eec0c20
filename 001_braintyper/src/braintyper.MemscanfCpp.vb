' Generates the C++ source of a stimulus routine for a DLL by writing it line by line to
' memscanf.cpp when memscanfType is clicked. The emitted function memscanSTIM reads its switches
' and levels from the gui array and runs a fixed sequence: it puts simulated or live input into
' er, copies er and vc into the entry neurons of IN_A, OUTA, OUTD and ASSC, applies iss patterns,
' places random stimuli into every level, then fans IN_A and OUTA activity out to the larger B, C
' and D levels. Each stage reads what earlier stages wrote, so the order of the emitted blocks is
' part of the behaviour. After the function's closing brace, the handler sets the fields a, level
' and srce and calls nloop once per level while file 2 is still open, and it closes the file last.
Partial Public Class braintyper

    Private Sub memscanfType_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles memscanfType.Click
        ' Label3 is cleared first and set to "OK" only after FileClose, so an error thrown
        ' anywhere in between leaves it empty.
        Label3.Text = ""
        ' A relative name, so the file lands in the process's current directory.
        outpath = "memscanf.cpp"
        ' OpenMode.Output creates or truncates the file. File number 2 is used by every PrintLine
        ' below and stays open through the nloop calls, so it must not already be open elsewhere
        ' when the button is clicked.
        FileOpen(2, outpath, OpenMode.Output)

        ' These header lines are copied verbatim into the generated file as C++ comments; nothing
        ' in the VB code reads them.
        PrintLine(2, "//memscanf.cpp ACdll 8-7-04 bak 273    rnd N stim")
        PrintLine(2, "//Bcb6 ver")
        PrintLine(2, "//pre-reg can range down to 0, but, post-fire catches 0 case; div by 2")
        PrintLine(2, "//0 reg pre, allows fires before reg squelch")
        PrintLine(2, "//post-fire div, prevents Ns stuck w/ 255 input til reg not 0")

        PrintLine(2)

        PrintLine(2, "// warnings expected from compile, converting long to unsigned char")

        PrintLine(2)

        PrintLine(2, "#include <windows.h>")

        ' Each doubled quote inside a VB string literal is written as one quote, so this emits
        ' #include "memscanf.h".
        PrintLine(2, "#include ""memscanf.h""")

        PrintLine(2)

        PrintLine(2, "#include <stdlib.h>")
        PrintLine(2, "#include <stdio.h>")
        PrintLine(2, "#include <time.h>")

        PrintLine(2)
        PrintLine(2)

        ' Variables declared at file scope in the generated C++ keep their values between calls of
        ' memscanSTIM. Only the ones assigned in the init block are refreshed on each call.
        PrintLine(2, "long gran,i,j,iaoltemp,n,levi,Ns,rasm,ioaomi,asaomi,m,s,q,n0,n2,n3,nSrce,erts,reglev,rsTry;")
        PrintLine(2, "long fires0,fires1,fires2,fires3,INs0,INs1,INs2,INs3,Ns0,Ns1,Ns2,Ns3,Nr,g177;")
        ' The g-prefixed unsigned char copies of gui entries hold 0..255, so a gui value above 255
        ' keeps only its low 8 bits when assigned at the top of the function.
        PrintLine(2, "unsigned char k,iaol,jiaol,p,iaom,jiaom,pm,om,a,bias,g181,g182,g184,g193,g194,g195;")
        PrintLine(2, "unsigned char g196,g223,fires_n3,g237,g238,g239,g240;")
        PrintLine(2, "float rsOfst,dvsr;")

        PrintLine(2)

        ' This neuron-feature table is emitted as comment text only. Across the generated code,
        ' index 0 is read as input level, 1 as delay, 2 as fires and 3 as tire, as the stim blocks
        ' below do.
        PrintLine(2, "//brain neuron arrays... [neuron feature ""nf""][neuron ""N""]")
        PrintLine(2, "//  local ""LSB"" (AOL) N types:")
        PrintLine(2, "//nf0=itsInput")
        PrintLine(2, "//nf1=itsDelay")
        PrintLine(2, "//nf2=itsFires")
        PrintLine(2, "//nf3=itsTire")
        PrintLine(2, "//nf4=itsAOLindex")
        PrintLine(2, "//nf5-8=collateral stim itsOuts; permanent out addrs")
        PrintLine(2, "//nf9-31=itsOuts, AOL... neighborhood addresses for FIRE-TOs")

        PrintLine(2)

        PrintLine(2, "//  long range ""MSB"" (AOM) N types:")
        PrintLine(2, "//nf0=AOM targeting index; 0-255 grps @ target level")
        PrintLine(2, "//nf1=offset within targeted grp, relative to this N's offset")
        PrintLine(2, "//nf2-31=itsOuts, AOM... addresses for FIRE-TOs")

        PrintLine(2)
        PrintLine(2)
        PrintLine(2)
        PrintLine(2)
        PrintLine(2)
        PrintLine(2)

        ' Emits the exported entry point with C linkage and the pascal calling convention. All
        ' five arguments are pointers to caller-owned arrays, and the body writes back through gui
        ' and er. The only return statement it emits returns 0.
        PrintLine(2, "extern ""C"" pascal __declspec(dllexport) long memscanSTIM(long *gui, short *er, long *ac, short *vc, short *iss)")
        PrintLine(2, "{")

        PrintLine(2)

        ' TAB(75) pads the printed line with spaces so the text after it starts at column 75,
        ' which keeps the right-hand section labels aligned in the output.
        PrintLine(2, "//file scope vars INIT", TAB(75), "//vars INIT")

        PrintLine(2)

        ' Runs on every call, so rasm and the g-copies always reflect the current gui values, and
        ' gui[243] is zeroed each time before any other block runs.
        PrintLine(2, "n=0;levi=0;Ns=0;rasm=gui[172];g181=gui[181];g182=gui[182];g184=gui[184];")
        PrintLine(2, "g193=gui[193];g194=gui[194];g195=gui[195];g196=gui[196];g223=gui[223];g237=gui[237];")
        PrintLine(2, "g238=gui[238];g239=gui[239];g240=gui[240];gui[243]=0;")

        PrintLine(2)
        PrintLine(2)
        PrintLine(2)

        ' Modes 1 to 3 overwrite one er bin each (bins 0, 128 and 255) rather than adding to it.
        ' They run before the 256-bin loop, so the value reaches IN_A if gui[203] is set.
        PrintLine(2, "    if(gui[177]==1){er[0]=64;} //I/O simulation; bottom single tone", TAB(75), "//I/O sim")

        PrintLine(2, "    if(gui[177]==2){er[128]=255;} //I/O simulation; middle single", TAB(75), "//I/O sim")

        PrintLine(2, "    if(gui[177]==3){er[255]=128;} //I/O simulation; top single tone", TAB(75), "//I/O sim")

        PrintLine(2)

        PrintLine(2, "    if(gui[177]==4) //I/O simulation; low end pattern", TAB(75), "//I/O sim")
        PrintLine(2, "    {")
        ' Mode 4 adds 6*k to every fourth bin and clamps at 255. For example, k=1 adds 6 to er[4],
        ' and k=20 adds 120 to er[80]. er is short, so the sum is tested before the store and
        ' cannot wrap.
        PrintLine(2, "        for(k=1;k<21;k++)")
        PrintLine(2, "        {")
        PrintLine(2, "            if((er[k*4]+(k*5)+k)<256){er[k*4]=er[k*4]+(k*5)+k;}")
        PrintLine(2, "            else{er[k*4]=255;}")
        PrintLine(2, "        }")
        PrintLine(2, "    }")

        PrintLine(2)

        PrintLine(2, "    if(gui[177]==5) //I/O simulation; mid pattern", TAB(75), "//I/O sim")
        PrintLine(2, "    {")
        ' Mode 5 adds 3*k to bins 84..164. For example, k=21 adds 63 to er[84], and k=41 adds 123
        ' to er[164].
        PrintLine(2, "        for(k=21;k<42;k++)")
        PrintLine(2, "        {")
        PrintLine(2, "            if((er[k*4]+(k*2)+k)<256){er[k*4]=er[k*4]+(k*2)+k;}")
        PrintLine(2, "            else{er[k*4]=255;}")
        PrintLine(2, "        }")
        PrintLine(2, "    }")

        PrintLine(2)

        PrintLine(2, "    if(gui[177]==6) //I/O simulation; high end pattern", TAB(75), "//I/O sim")
        PrintLine(2, "    {")
        ' Mode 6 adds 2*k to bins 168..252. For example, k=42 adds 84 to er[168], and k=63 adds
        ' 126 to er[252].
        PrintLine(2, "        for(k=42;k<64;k++)")
        PrintLine(2, "        {")
        PrintLine(2, "            if((er[k*4]+(k*1)+k)<256){er[k*4]=er[k*4]+(k*1)+k;}")
        PrintLine(2, "            else{er[k*4]=255;}")
        PrintLine(2, "        }")
        PrintLine(2, "    }")

        PrintLine(2)

        PrintLine(2, "    if(gui[177]==7) //I/O simulation; wide pattern", TAB(75), "//I/O sim")
        PrintLine(2, "    {")
        ' Mode 7 spans bins 4..252 with the same 3*k step as mode 5. For example, k=10 adds 30 to
        ' er[40].
        PrintLine(2, "        for(k=1;k<64;k++)")
        PrintLine(2, "        {")
        PrintLine(2, "            if((er[k*4]+(k*2)+k)<256){er[k*4]=er[k*4]+(k*2)+k;}")
        PrintLine(2, "            else{er[k*4]=255;}")
        PrintLine(2, "        }")
        PrintLine(2, "    }")

        PrintLine(2)

        PrintLine(2, "    if(gui[177]>10 && gui[177]<16) //I/O simulation; temporal stim; up to 16 series elements", TAB(75), "//I/O sim")
        PrintLine(2, "    {")
        ' tsi counts calls, and tsi/gui[286] picks the series element. With gui[286]=5, each of
        ' the 16 elements is held for 5 calls. When tsi reaches 80, the element index would be 16,
        ' so tsi and gui[177] reset to 0 and the mode turns itself off. On that call g177 is read
        ' after the reset, so ts[0][0] is the element used.
        PrintLine(2, "        tsi++; if(tsi/gui[286] >15){tsi=0; gui[177]=0;} //after 16 data, reset index & sw to mode 0")
        PrintLine(2, "        g177=gui[177];erts=ts[g177][tsi/gui[286]]; //gui[286] reps per data; 5 fires per data; ~.3-3 sec")
        ' A series value of 0 means nothing is set on that call. Any other value is taken as an er
        ' bin number and set to 65, overwriting rather than adding.
        PrintLine(2, "        if(erts>0){er[erts]=65;}")
        PrintLine(2, "    }")

        PrintLine(2)
        PrintLine(2)

        PrintLine(2, "//er[] was modified with dft results (for tests, VB clears er[] ea cycle)")
        PrintLine(2, "//vc[] was updated at end of last cycle, but may have been cleared by VB anti-bog")
        PrintLine(2, "// or modified for OutSideStim")
        PrintLine(2, "//on flag, add vc[] to er[] for direct internal ""OUT""->IN_A")
        PrintLine(2, "//on flag, add er[] to IN_A n0's, w/o ovflo")
        PrintLine(2, "//on flag, add vc[] to OUTA n0's, w/o ovflo")
        PrintLine(2, "//on flag, add vc[] to OUTD n0's, w/o ovflo insted of OUTA, for rvs I/O direction OUT")

        PrintLine(2)

        ' One pass per spectrum bin. Within a pass, the vc-to-er step runs before the er-to-IN_A
        ' step, so with gui[198] and gui[203] both on, vc reaches IN_A through er in the same
        ' call.
        PrintLine(2, "    for(j=0;j<256;j++)")
        PrintLine(2, "    {")

        ' After adding vc, er is clamped at 255, so er values stay in the 0..255 range that the
        ' IN_A step below assumes.
        PrintLine(2, "        if(gui[198]==1){er[j]=er[j]+vc[j];if(er[j]>255){er[j]=255;}}", TAB(75), "//vc -> er")

        PrintLine(2)

        PrintLine(2, "        if(gui[197]==1 && gui[241]==0) //rvs direction not selected for Out side I/O", TAB(75), "//idft -> OUTA")
        PrintLine(2, "        {")
        ' Bin j maps to OUTA element j*4, so bins 0..255 land on elements 0..1020, every fourth
        ' one, inside the 1024 range used for OUTA elsewhere.
        PrintLine(2, "            if(OUTA[0][j*4]+vc[j]<256)")
        PrintLine(2, "            {OUTA[0][j*4]=OUTA[0][j*4]+vc[j];}", TAB(75), "//vc[] -> OUTA I/O")
        PrintLine(2, "            else {OUTA[0][j*4]=255;} //no ovflo inputs")
        PrintLine(2, "        }")
        ' gui[241] picks the target when gui[197] is on: OUTA at stride 4, or OUTD at stride 256.
        ' The else-if means only one of the two receives vc.
        PrintLine(2, "        else if(gui[197]==1 && gui[241]==1) //rvs direction selected for Out side I/O", TAB(75), "//idft -> OUTD")
        PrintLine(2, "        {")
        ' For example, bin 3 maps to OUTD element 768. The largest, bin 255, maps to 65280, inside
        ' the 65536 range used for OUTD.
        PrintLine(2, "            if(OUTD[0][j*256]+vc[j]<256)")
        PrintLine(2, "            {OUTD[0][j*256]=OUTD[0][j*256]+vc[j];}", TAB(75), "//vc[] -> OUTD I/O")
        PrintLine(2, "            else {OUTD[0][j*256]=255;} //no ovflo inputs")
        PrintLine(2, "        }")

        PrintLine(2)

        ' This test is separate from the if/else above, so a vc value of exactly 255 is both added
        ' to OUTA or OUTD and used here as a fire trigger.
        PrintLine(2, "        if(gui[197]==1 && vc[j]==255) //n1 idft source stim by vc[] idft position", TAB(75), "//idft -> H2 n1s")
        PrintLine(2, "        {// gui197=idft->OUTAchk, vc[]=255 is oss flag @ freq")
        ' n1vc[j] rotates through 0..15, so successive triggers at one bin hit the 16 n1 slots in
        ' turn. For example, with j=2 and n1vc[2]=3, m=12 and n1vc[2] becomes 4.
        PrintLine(2, "            m=n1vc[j]*4;n1vc[j]++;if(n1vc[j]>15){n1vc[j]=0;} //16 n1s per idft freq... next time oss @ this freq, use next n1... oss should repeat 16x!!")
        PrintLine(2, "            ASSC[0][(j*64)+16385+m]=255; //IHI2 reliable n1 fire //no hit RAS n1s needed?")
        PrintLine(2, "            ASSC[0][(j*64)+32769+m]=255; //OHI2 reliable n1 fire; 64 Ns per idft freq")
        PrintLine(2, "        }")

        PrintLine(2)

        PrintLine(2, "        if(gui[203]==1)", TAB(75), "//dft -> IN_A")
        PrintLine(2, "        {")
        ' Bin j maps to IN_A element j*4 with the same stride and clamp as the OUTA copy, so each
        ' bin feeds one n0 of IN_A.
        PrintLine(2, "            if(IN_A[0][j*4]+er[j]<256)")
        PrintLine(2, "            {IN_A[0][j*4]=IN_A[0][j*4]+er[j];}", TAB(75), "//er[] -> IN_A I/O")
        PrintLine(2, "            else {IN_A[0][j*4]=255;} //no ovflo inputs")
        PrintLine(2, "        }")
        PrintLine(2, "    }")

        PrintLine(2)
        PrintLine(2)
        PrintLine(2)

        PrintLine(2, "    if(gui[260]==1) //n1 idft source stim by iss[] pattern", TAB(75), "//stim OUTA/IN_A/OH2n1s")
        PrintLine(2, "    {")
        ' iss index j times 4 equals bin*64 + slot*4 when j = bin*16 + slot, so this loop
        ' addresses the same ASSC cells as the vc trigger above. For example, bin 2, slot 3 gives
        ' j=35 and offset 140 = 128+12.
        PrintLine(2, "        for(j=0;j<256*16;j++) //iss() holds 16 idft sources / freq")
        PrintLine(2, "        {")
        PrintLine(2, "            if(gui[262]==1) //IHI2 reliable n1 fire //no hit RAS n1s needed?")
        PrintLine(2, "            {")
        ' A zero pattern entry parks the neuron: tire is set high, fires is cleared, delay is
        ' maxed, and input is 1 so that the neuron is revisited.
        PrintLine(2, "                if(iss[j]==0){")
        PrintLine(2, "                ASSC[3][(j*4)+16385]=254; //3=ItsTire, long tire")
        PrintLine(2, "                ASSC[2][(j*4)+16385]=0; //2=ItsFires, reset for next use")
        PrintLine(2, "                ASSC[1][(j*4)+16385]=255; //2=ItsDelay, reset for next use")
        PrintLine(2, "                ASSC[0][(j*4)+16385]=1;} //hook to re-test itsTire //0=ItsInput")
        PrintLine(2, "                else{")
        PrintLine(2, "                ASSC[3][(j*4)+16385]=0; //3=ItsTire, not tired")
        ' Integer division, so gui[237]=200 gives a fires count of 50, and values 0..3 give 0.
        PrintLine(2, "                ASSC[2][(j*4)+16385]=gui[237]/4; //2=ItsFires, setup as target; gui237=itsTire, 1/4-tired")
        PrintLine(2, "                ASSC[1][(j*4)+16385]=0; //2=ItsDelay, set for immediate fire")
        PrintLine(2, "                ASSC[0][(j*4)+16385]=iss[j];} //set stim")
        PrintLine(2, "            }")

        ' This block is independent of the one above, so with gui[262] and gui[263] both set, each
        ' pattern entry is applied to both ASSC ranges, 16385.. and 32769...
        PrintLine(2, "            if(gui[263]==1) //OHI2 reliable n1 fire //no hit RAS n1s needed?")
        PrintLine(2, "            {")
        PrintLine(2, "                if(iss[j]==0){")
        PrintLine(2, "                ASSC[3][(j*4)+32769]=254; //3=ItsTire, long tire")
        PrintLine(2, "                ASSC[2][(j*4)+32769]=0; //2=ItsFires, reset for next use")
        PrintLine(2, "                ASSC[1][(j*4)+32769]=255; //2=ItsDelay, reset for next use")
        PrintLine(2, "                ASSC[0][(j*4)+32769]=1;} //hook to re-test itsTire //0=ItsInput")
        PrintLine(2, "                else{")
        PrintLine(2, "                ASSC[3][(j*4)+32769]=0; //3=ItsTire, not tired")
        PrintLine(2, "                ASSC[2][(j*4)+32769]=gui[237]/4; //2=ItsFires, setup as target; gui237=itsTire, 1/4-tired")
        PrintLine(2, "                ASSC[1][(j*4)+32769]=0; //2=ItsDelay, set for immediate fire")
        PrintLine(2, "                ASSC[0][(j*4)+32769]=iss[j];} //set stim")
        PrintLine(2, "            }")
        PrintLine(2, "        }")
        PrintLine(2, "    }")

        PrintLine(2)
        PrintLine(2)

        ' Random stimulation runs only if at least one neuron class flag (n0..n3) is on. The flags
        ' are then checked per draw below.
        PrintLine(2, "    if(gui[266]==1 || gui[267]==1 || gui[268]==1 || gui[269]==1) //rnd N stim flgs", TAB(75), "//rnd N stim")
        PrintLine(2, "    {")
        PrintLine(2, "        rsOfst=gui[265]; //dens is passed in gui#")
        ' rsOfst is the slice width. For example, gui[265]=64 gives dvsr=512 and gran=16777216.
        ' Since rsOfst is float, rsOfst above 32768 makes dvsr a fraction, such as 65536 giving
        ' 0.5, and gran 16384.
        PrintLine(2, "        dvsr=32768/rsOfst; //dvsr can go to fraction")
        PrintLine(2, "        gran=32768*dvsr; //if so, add rnd granularity")

        PrintLine(2)

        PrintLine(2, "        j=1024/rsOfst; //j = how many rnd stims / lvl, @ lvl")
        PrintLine(2, "        if(j==0){j=1;}")
        PrintLine(2, "        m=0;")
        ' The same j serves both the IN_A loop and the OUTA loop, since both levels have 1024
        ' neurons. m is reset to 0 before each level's loop.
        PrintLine(2, "        for(i=0;i<j;i++) //stims/lvl", TAB(75), "//rndStim IN_A")
        PrintLine(2, "        {")
        PrintLine(2, "            rsTry=0; //draws for this stim")
        PrintLine(2, "rsLoop0:")
        ' Every draw counts; after 4*rsOfst draws, four a neuron of the slice, the stim is dropped and m
        ' moves on, so a slice whose neurons are all tired, active or of a class that is off (with
        ' gui[265]=1 every slice is one n0) can't keep the loop drawing forever.
        PrintLine(2, "            if(++rsTry>4*rsOfst){m=m+rsOfst;continue;} //no free N found in slice; skip it")
        ' If RAND_MAX is 32767, then with rsOfst=64 the first term spans 0..63 and the second is
        ' nearly 0, so q is an offset inside the slice. With dvsr=0.5, the first term is always
        ' even, and the second term adds 0 or 1 so that odd offsets can be reached. The sum is
        ' truncated to long.
        PrintLine(2, "            q=(rand()/dvsr)+(rand()/gran);")
        ' q%4 picks the neuron class (n0..n3) inside each group of 4; a class whose flag is 0 is
        ' never stimmed, the draw is just repeated within the count above.
        PrintLine(2, "            if(gui[266]==0){if(q%4==0){goto rsLoop0;}} //n0's no fire rnd")
        PrintLine(2, "            if(gui[267]==0){if(q%4==1){goto rsLoop0;}} //n1's no fire rnd")
        PrintLine(2, "            if(gui[268]==0){if(q%4==2){goto rsLoop0;}} //n2's no fire rnd")
        PrintLine(2, "            if(gui[269]==0){if(q%4==3){goto rsLoop0;}} //n3's no fire rnd")
        ' The jump goes past the loop's end, so one out-of-range draw ends stimulation for the
        ' whole level, not just this slice.
        PrintLine(2, "            if(m+q>=1024){goto rsEnd0;} //out of bounds; low dens miss")
        ' A rejected neuron sends control back to the draw label, which counts the attempt, so the
        ' retry cap also bounds these checks.
        PrintLine(2, "            if(IN_A[3][m+q]>0){goto rsLoop0;} //tired Ns no fire rnd")
        PrintLine(2, "            if(IN_A[0][m+q]>0){goto rsLoop0;} //active Ns no fire rnd")
        ' A stim sets input to the gui[264] level, delay to 0 and fires to 1, and it writes only
        ' neurons that were neither tired nor active.
        PrintLine(2, "            IN_A[0][m+q]=gui[264]; //rnd N stims @ lvl")
        PrintLine(2, "            IN_A[1][m+q]=0; //clear delay# for 1st fire assured")
        PrintLine(2, "            IN_A[2][m+q]=1; //set fires#, to be low-active target")
        ' m advances one slice only after a successful stim. The skip path at the cap advances it
        ' too, so slices are visited in order with at most one stim each.
        PrintLine(2, "            m=m+rsOfst;")
        PrintLine(2, "        }")
        PrintLine(2, "rsEnd0:")

        PrintLine(2, "        m=0;")
        PrintLine(2, "        for(i=0;i<j;i++) //stims/lvl", TAB(75), "//rndStim OUTA")
        PrintLine(2, "        {")
        PrintLine(2, "            rsTry=0; //draws for this stim")
        PrintLine(2, "rsLoop1:")
        PrintLine(2, "            if(++rsTry>4*rsOfst){m=m+rsOfst;continue;} //no free N found in slice; skip it")
        PrintLine(2, "            q=(rand()/dvsr)+(rand()/gran);")
        PrintLine(2, "            if(gui[266]==0){if(q%4==0){goto rsLoop1;}} //n0's no fire rnd")
        PrintLine(2, "            if(gui[267]==0){if(q%4==1){goto rsLoop1;}} //n1's no fire rnd")
        PrintLine(2, "            if(gui[268]==0){if(q%4==2){goto rsLoop1;}} //n2's no fire rnd")
        PrintLine(2, "            if(gui[269]==0){if(q%4==3){goto rsLoop1;}} //n3's no fire rnd")
        PrintLine(2, "            if(m+q>=1024){goto rsEnd1;} //out of bounds; low dens miss")
        PrintLine(2, "            if(OUTA[3][m+q]>0){goto rsLoop1;} //tired Ns no fire rnd")
        PrintLine(2, "            if(OUTA[0][m+q]>0){goto rsLoop1;} //active Ns no fire rnd")
        PrintLine(2, "            OUTA[0][m+q]=gui[264]; //rnd N stims @ lvl")
        PrintLine(2, "            OUTA[1][m+q]=0; //clear delay# for 1st fire assured")
        PrintLine(2, "            OUTA[2][m+q]=1; //set fires#, to be low-active target")
        PrintLine(2, "            m=m+rsOfst;")
        PrintLine(2, "        }")
        PrintLine(2, "rsEnd1:")

        ' j is recomputed for the 4096-neuron B levels. For example, rsOfst=64 gives 64 stims each
        ' for IN_B and OUTB.
        PrintLine(2, "        j=4096/rsOfst; //j = how many rnd stims / lvl, @ lvl")
        PrintLine(2, "        if(j==0){j=1;}")
        PrintLine(2, "        m=0;")
        PrintLine(2, "        for(i=0;i<j;i++) //stims/lvl", TAB(75), "//rndStim IN_B")
        PrintLine(2, "        {")
        PrintLine(2, "            rsTry=0; //draws for this stim")
        PrintLine(2, "rsLoop2:")
        PrintLine(2, "            if(++rsTry>4*rsOfst){m=m+rsOfst;continue;} //no free N found in slice; skip it")
        PrintLine(2, "            q=(rand()/dvsr)+(rand()/gran);")
        PrintLine(2, "            if(gui[266]==0){if(q%4==0){goto rsLoop2;}} //n0's no fire rnd")
        PrintLine(2, "            if(gui[267]==0){if(q%4==1){goto rsLoop2;}} //n1's no fire rnd")
        PrintLine(2, "            if(gui[268]==0){if(q%4==2){goto rsLoop2;}} //n2's no fire rnd")
        PrintLine(2, "            if(gui[269]==0){if(q%4==3){goto rsLoop2;}} //n3's no fire rnd")
        PrintLine(2, "            if(m+q>=4096){goto rsEnd2;} //out of bounds; low dens miss")
        PrintLine(2, "            if(IN_B[3][m+q]>0){goto rsLoop2;} //tired Ns no fire rnd")
        PrintLine(2, "            if(IN_B[0][m+q]>0){goto rsLoop2;} //active Ns no fire rnd")
        PrintLine(2, "            IN_B[0][m+q]=gui[264]; //rnd N stims @ lvl")
        PrintLine(2, "            IN_B[1][m+q]=0; //clear delay# for 1st fire assured")
        PrintLine(2, "            IN_B[2][m+q]=1; //set fires#, to be low-active target")
        PrintLine(2, "            m=m+rsOfst;")
        PrintLine(2, "        }")
        PrintLine(2, "rsEnd2:")

        PrintLine(2, "        m=0;")
        PrintLine(2, "        for(i=0;i<j;i++) //stims/lvl", TAB(75), "//rndStim OUTB")
        PrintLine(2, "        {")
        PrintLine(2, "            rsTry=0; //draws for this stim")
        PrintLine(2, "rsLoop3:")
        PrintLine(2, "            if(++rsTry>4*rsOfst){m=m+rsOfst;continue;} //no free N found in slice; skip it")
        PrintLine(2, "            q=(rand()/dvsr)+(rand()/gran);")
        PrintLine(2, "            if(gui[266]==0){if(q%4==0){goto rsLoop3;}} //n0's no fire rnd")
        PrintLine(2, "            if(gui[267]==0){if(q%4==1){goto rsLoop3;}} //n1's no fire rnd")
        PrintLine(2, "            if(gui[268]==0){if(q%4==2){goto rsLoop3;}} //n2's no fire rnd")
        PrintLine(2, "            if(gui[269]==0){if(q%4==3){goto rsLoop3;}} //n3's no fire rnd")
        PrintLine(2, "            if(m+q>=4096){goto rsEnd3;} //out of bounds; low dens miss")
        PrintLine(2, "            if(OUTB[3][m+q]>0){goto rsLoop3;} //tired Ns no fire rnd")
        PrintLine(2, "            if(OUTB[0][m+q]>0){goto rsLoop3;} //active Ns no fire rnd")
        PrintLine(2, "            OUTB[0][m+q]=gui[264]; //rnd N stims @ lvl")
        PrintLine(2, "            OUTB[1][m+q]=0; //clear delay# for 1st fire assured")
        PrintLine(2, "            OUTB[2][m+q]=1; //set fires#, to be low-active target")
        PrintLine(2, "            m=m+rsOfst;")
        PrintLine(2, "        }")
        PrintLine(2, "rsEnd3:")

        ' For the 16384-neuron C levels, rsOfst=64 gives 256 stims per level.
        PrintLine(2, "        j=16384/rsOfst; //j = how many rnd stims / lvl, @ lvl")
        PrintLine(2, "        if(j==0){j=1;}")
        PrintLine(2, "        m=0;")
        PrintLine(2, "        for(i=0;i<j;i++) //stims/lvl", TAB(75), "//rndStim IN_C")
        PrintLine(2, "        {")
        PrintLine(2, "            rsTry=0; //draws for this stim")
        PrintLine(2, "rsLoop4:")
        PrintLine(2, "            if(++rsTry>4*rsOfst){m=m+rsOfst;continue;} //no free N found in slice; skip it")
        PrintLine(2, "            q=(rand()/dvsr)+(rand()/gran);")
        PrintLine(2, "            if(gui[266]==0){if(q%4==0){goto rsLoop4;}} //n0's no fire rnd")
        PrintLine(2, "            if(gui[267]==0){if(q%4==1){goto rsLoop4;}} //n1's no fire rnd")
        PrintLine(2, "            if(gui[268]==0){if(q%4==2){goto rsLoop4;}} //n2's no fire rnd")
        PrintLine(2, "            if(gui[269]==0){if(q%4==3){goto rsLoop4;}} //n3's no fire rnd")
        PrintLine(2, "            if(m+q>=16384){goto rsEnd4;} //out of bounds; low dens miss")
        PrintLine(2, "            if(IN_C[3][m+q]>0){goto rsLoop4;} //tired Ns no fire rnd")
        PrintLine(2, "            if(IN_C[0][m+q]>0){goto rsLoop4;} //active Ns no fire rnd")
        PrintLine(2, "            IN_C[0][m+q]=gui[264]; //rnd N stims @ lvl")
        PrintLine(2, "            IN_C[1][m+q]=0; //clear delay# for 1st fire assured")
        PrintLine(2, "            IN_C[2][m+q]=1; //set fires#, to be low-active target")
        PrintLine(2, "            m=m+rsOfst;")
        PrintLine(2, "        }")
        PrintLine(2, "rsEnd4:")

        PrintLine(2, "        m=0;")
        PrintLine(2, "        for(i=0;i<j;i++) //stims/lvl", TAB(75), "//rndStim OUTC")
        PrintLine(2, "        {")
        PrintLine(2, "            rsTry=0; //draws for this stim")
        PrintLine(2, "rsLoop5:")
        PrintLine(2, "            if(++rsTry>4*rsOfst){m=m+rsOfst;continue;} //no free N found in slice; skip it")
        PrintLine(2, "            q=(rand()/dvsr)+(rand()/gran);")
        PrintLine(2, "            if(gui[266]==0){if(q%4==0){goto rsLoop5;}} //n0's no fire rnd")
        PrintLine(2, "            if(gui[267]==0){if(q%4==1){goto rsLoop5;}} //n1's no fire rnd")
        PrintLine(2, "            if(gui[268]==0){if(q%4==2){goto rsLoop5;}} //n2's no fire rnd")
        PrintLine(2, "            if(gui[269]==0){if(q%4==3){goto rsLoop5;}} //n3's no fire rnd")
        PrintLine(2, "            if(m+q>=16384){goto rsEnd5;} //out of bounds; low dens miss")
        PrintLine(2, "            if(OUTC[3][m+q]>0){goto rsLoop5;} //tired Ns no fire rnd")
        PrintLine(2, "            if(OUTC[0][m+q]>0){goto rsLoop5;} //active Ns no fire rnd")
        PrintLine(2, "            OUTC[0][m+q]=gui[264]; //rnd N stims @ lvl")
        PrintLine(2, "            OUTC[1][m+q]=0; //clear delay# for 1st fire assured")
        PrintLine(2, "            OUTC[2][m+q]=1; //set fires#, to be low-active target")
        PrintLine(2, "            m=m+rsOfst;")
        PrintLine(2, "        }")
        PrintLine(2, "rsEnd5:")

        ' This j of 65536/rsOfst serves IN_D, OUTD and ASSC, since the ASSC loop reuses it without
        ' recomputing. All three are bounded at 65536.
        PrintLine(2, "        j=65536/rsOfst; //j = how many rnd stims / lvl, @ lvl")
        PrintLine(2, "        if(j==0){j=1;}")
        PrintLine(2, "        m=0;")
        PrintLine(2, "        for(i=0;i<j;i++) //stims/lvl", TAB(75), "//rndStim IN_D")
        PrintLine(2, "        {")
        PrintLine(2, "            rsTry=0; //draws for this stim")
        PrintLine(2, "rsLoop6:")
        PrintLine(2, "            if(++rsTry>4*rsOfst){m=m+rsOfst;continue;} //no free N found in slice; skip it")
        PrintLine(2, "            q=(rand()/dvsr)+(rand()/gran);")
        PrintLine(2, "            if(gui[266]==0){if(q%4==0){goto rsLoop6;}} //n0's no fire rnd")
        PrintLine(2, "            if(gui[267]==0){if(q%4==1){goto rsLoop6;}} //n1's no fire rnd")
        PrintLine(2, "            if(gui[268]==0){if(q%4==2){goto rsLoop6;}} //n2's no fire rnd")
        PrintLine(2, "            if(gui[269]==0){if(q%4==3){goto rsLoop6;}} //n3's no fire rnd")
        PrintLine(2, "            if(m+q>=65536){goto rsEnd6;} //out of bounds; low dens miss")
        PrintLine(2, "            if(IN_D[3][m+q]>0){goto rsLoop6;} //tired Ns no fire rnd")
        PrintLine(2, "            if(IN_D[0][m+q]>0){goto rsLoop6;} //active Ns no fire rnd")
        PrintLine(2, "            IN_D[0][m+q]=gui[264]; //rnd N stims @ lvl")
        PrintLine(2, "            IN_D[1][m+q]=0; //clear delay# for 1st fire assured")
        PrintLine(2, "            IN_D[2][m+q]=1; //set fires#, to be low-active target")
        PrintLine(2, "            m=m+rsOfst;")
        PrintLine(2, "        }")
        PrintLine(2, "rsEnd6:")

        PrintLine(2, "        m=0;")
        PrintLine(2, "        for(i=0;i<j;i++) //stims/lvl", TAB(75), "//rndStim OUTD")
        PrintLine(2, "        {")
        PrintLine(2, "            rsTry=0; //draws for this stim")
        PrintLine(2, "rsLoop7:")
        PrintLine(2, "            if(++rsTry>4*rsOfst){m=m+rsOfst;continue;} //no free N found in slice; skip it")
        PrintLine(2, "            q=(rand()/dvsr)+(rand()/gran);")
        PrintLine(2, "            if(gui[266]==0){if(q%4==0){goto rsLoop7;}} //n0's no fire rnd")
        PrintLine(2, "            if(gui[267]==0){if(q%4==1){goto rsLoop7;}} //n1's no fire rnd")
        PrintLine(2, "            if(gui[268]==0){if(q%4==2){goto rsLoop7;}} //n2's no fire rnd")
        PrintLine(2, "            if(gui[269]==0){if(q%4==3){goto rsLoop7;}} //n3's no fire rnd")
        PrintLine(2, "            if(m+q>=65536){goto rsEnd7;} //out of bounds; low dens miss")
        PrintLine(2, "            if(OUTD[3][m+q]>0){goto rsLoop7;} //tired Ns no fire rnd")
        PrintLine(2, "            if(OUTD[0][m+q]>0){goto rsLoop7;} //active Ns no fire rnd")
        PrintLine(2, "            OUTD[0][m+q]=gui[264]; //rnd N stims @ lvl")
        PrintLine(2, "            OUTD[1][m+q]=0; //clear delay# for 1st fire assured")
        PrintLine(2, "            OUTD[2][m+q]=1; //set fires#, to be low-active target")
        PrintLine(2, "            m=m+rsOfst;")
        PrintLine(2, "        }")
        PrintLine(2, "rsEnd7:")

        PrintLine(2, "        m=0;")
        PrintLine(2, "        for(i=0;i<j;i++) //stims/lvl", TAB(75), "//rndStim ASSC")
        PrintLine(2, "        {")
        PrintLine(2, "            rsTry=0; //draws for this stim")
        PrintLine(2, "rsLoop8:")
        PrintLine(2, "            if(++rsTry>4*rsOfst){m=m+rsOfst;continue;} //no free N found in slice; skip it")
        PrintLine(2, "            q=(rand()/dvsr)+(rand()/gran);")
        PrintLine(2, "            if(gui[266]==0){if(q%4==0){goto rsLoop8;}} //n0's no fire rnd")
        PrintLine(2, "            if(gui[267]==0){if(q%4==1){goto rsLoop8;}} //n1's no fire rnd")
        PrintLine(2, "            if(gui[268]==0){if(q%4==2){goto rsLoop8;}} //n2's no fire rnd")
        PrintLine(2, "            if(gui[269]==0){if(q%4==3){goto rsLoop8;}} //n3's no fire rnd")
        PrintLine(2, "            if(m+q>=65536){goto rsEnd8;} //out of bounds; low dens miss")
        PrintLine(2, "            if(ASSC[3][m+q]>0){goto rsLoop8;} //tired Ns no fire rnd")
        PrintLine(2, "            if(ASSC[0][m+q]>0){goto rsLoop8;} //active Ns no fire rnd")
        PrintLine(2, "            ASSC[0][m+q]=gui[264]; //rnd N stims @ lvl")
        PrintLine(2, "            ASSC[1][m+q]=0; //clear delay# for 1st fire assured")
        PrintLine(2, "            ASSC[2][m+q]=1; //set fires#, to be low-active target")
        PrintLine(2, "            m=m+rsOfst;")
        PrintLine(2, "        }")
        PrintLine(2, "rsEnd8:")
        PrintLine(2, "    }")

        PrintLine(2)
        PrintLine(2)

        ' Visits every fourth IN_A and OUTA element, 0..1020, the same elements fed from er and vc
        ' above. Because it runs after random stim, randomly stimmed n0s are fanned out too.
        PrintLine(2, "    for(j=0;j<1024;j=j+4)", TAB(75), "//DFT I/O MAPPING")
        PrintLine(2, "    {")

        PrintLine(2, "        if(IN_A[0][j]>0)", TAB(75), "//IN")
        PrintLine(2, "        {")
        ' For example, j=8 copies the level to IN_B 36 and 44, IN_C 132 and 140, and IN_D 516 and
        ' 524. The largest, j=1020, reaches 4092, 16332 and 65292, inside each level's range. The
        ' copies overwrite rather than add.
        PrintLine(2, "            IN_B[0][(j*4)+4]=IN_A[0][j];")
        PrintLine(2, "            IN_B[0][(j*4)+12]=IN_A[0][j];")
        PrintLine(2, "            IN_C[0][(j*16)+4]=IN_A[0][j];")
        PrintLine(2, "            IN_C[0][(j*16)+12]=IN_A[0][j];")
        PrintLine(2, "            IN_D[0][(j*64)+4]=IN_A[0][j];")
        PrintLine(2, "            IN_D[0][(j*64)+12]=IN_A[0][j];")

        PrintLine(2)

        ' s limits the neighbours to at most 30 higher elements, j+4..j+120, and the cap at 1024
        ' stops the scan at the end of IN_A.
        PrintLine(2, "            s=j+124;")
        PrintLine(2, "            if(s>1024){s=1024;}")
        PrintLine(2, "            for(m=j+4;m<s;m=m+4)", TAB(75), "//dft diff calcs")
        PrintLine(2, "            {")
        ' Only neighbours at or above the gui[179] threshold count. The value of IN_A at j itself
        ' only gates entry to this block.
        PrintLine(2, "                if(IN_A[0][m]>=gui[179])")
        PrintLine(2, "                {")
        PrintLine(2, "                    for(q=0;q<65536;q=q+256)", TAB(75), "//diff mapping")
        PrintLine(2, "                    {")
        ' The neighbour distance d=m-j (4..120) picks offset 2d+12 (20..252) in each of the 256
        ' blocks of 256 in IN_D. For example, j=40, m=60 adds hit[6] to IN_D 52, 308, ..., 65332,
        ' clamped at 255.
        PrintLine(2, "                        if(IN_D[0][((m-j)*2)+12+q]+hit[6]<256)")
        PrintLine(2, "                        {IN_D[0][((m-j)*2)+12+q]=IN_D[0][((m-j)*2)+12+q]+hit[6];}")
        PrintLine(2, "                        else{IN_D[0][((m-j)*2)+12+q]=255;}")
        PrintLine(2, "                    }")
        PrintLine(2, "                }")
        PrintLine(2, "            }")

        PrintLine(2)

        PrintLine(2, "            s=j+784;")
        PrintLine(2, "            if(s>1024){s=1024;}")
        ' m steps by 112 from j+112 while below j+784, so up to six neighbours are checked: j+112,
        ' 224, 336, 448, 560 and 672.
        PrintLine(2, "            for(m=j+112;m<s;m=m+112)", TAB(75), "//octave diffs")
        PrintLine(2, "            {")
        PrintLine(2, "                if(IN_A[0][m]>=gui[179])")
        PrintLine(2, "                {")
        PrintLine(2, "                    for(q=0;q<16384;q=q+64)", TAB(75), "//octave mapping")
        PrintLine(2, "                    {")
        ' The distance is a multiple of 112, so d/14 is exact: 8, 16, ..., 48, giving offsets
        ' 20..60 in each of the 256 blocks of 64 in IN_C. For example, d=224 adds hit[4] to IN_C
        ' 28, 92, ..., clamped at 255.
        PrintLine(2, "                        if(IN_C[0][((m-j)/14)+12+q]+hit[4]<256)")
        PrintLine(2, "                        {IN_C[0][((m-j)/14)+12+q]=IN_C[0][((m-j)/14)+12+q]+hit[4];}")
        PrintLine(2, "                        else{IN_C[0][((m-j)/14)+12+q]=255;}")
        PrintLine(2, "                    }")
        PrintLine(2, "                }")
        PrintLine(2, "            }")

        PrintLine(2)

        PrintLine(2, "        }")

        PrintLine(2)

        ' With no text before TAB(75), this prints only a padded section label.
        PrintLine(2, TAB(75), "//IDFT I/O MAPPING")

        ' This mirrors the IN fan-out for OUTA into OUTB, OUTC and OUTD, with the same offsets and
        ' the same gui[179] threshold.
        PrintLine(2, "        if(OUTA[0][j]>0)", TAB(75), "//OUT")
        PrintLine(2, "        {")
        PrintLine(2, "            OUTB[0][(j*4)+4]=OUTA[0][j];")
        PrintLine(2, "            OUTB[0][(j*4)+12]=OUTA[0][j];")
        PrintLine(2, "            OUTC[0][(j*16)+4]=OUTA[0][j];")
        PrintLine(2, "            OUTC[0][(j*16)+12]=OUTA[0][j];")
        PrintLine(2, "            OUTD[0][(j*64)+4]=OUTA[0][j];")
        PrintLine(2, "            OUTD[0][(j*64)+12]=OUTA[0][j];")

        PrintLine(2)

        PrintLine(2, "            s=j+124;")
        PrintLine(2, "            if(s>1024){s=1024;}")
        PrintLine(2, "            for(m=j+4;m<s;m=m+4)", TAB(75), "//idft diff calcs")
        PrintLine(2, "            {")
        PrintLine(2, "                if(OUTA[0][m]>=gui[179])")
        PrintLine(2, "                {")
        PrintLine(2, "                    for(q=0;q<65536;q=q+256)", TAB(75), "//diff mapping")
        PrintLine(2, "                    {")
        ' This uses hit[7] where the IN side uses hit[6]. The offsets 2d+12 and the 255 clamp are
        ' the same.
        PrintLine(2, "                        if(OUTD[0][((m-j)*2)+12+q]+hit[7]<256)")
        PrintLine(2, "                        {OUTD[0][((m-j)*2)+12+q]=OUTD[0][((m-j)*2)+12+q]+hit[7];}")
        PrintLine(2, "                        else{OUTD[0][((m-j)*2)+12+q]=255;}")
        PrintLine(2, "                    }")
        PrintLine(2, "                }")
        PrintLine(2, "            }")

        PrintLine(2)

        PrintLine(2, "            s=j+784;")
        PrintLine(2, "            if(s>1024){s=1024;}")
        PrintLine(2, "            for(m=j+112;m<s;m=m+112)", TAB(75), "//octave diffs")
        PrintLine(2, "            {")
        PrintLine(2, "                if(OUTA[0][m]>=gui[179])")
        PrintLine(2, "                {")
        PrintLine(2, "                    for(q=0;q<16384;q=q+64)", TAB(75), "//octave mapping")
        PrintLine(2, "                    {")
        ' This uses hit[5] where the IN side uses hit[4]. The d/14 offsets are the same.
        PrintLine(2, "                        if(OUTC[0][((m-j)/14)+12+q]+hit[5]<256)")
        PrintLine(2, "                        {OUTC[0][((m-j)/14)+12+q]=OUTC[0][((m-j)/14)+12+q]+hit[5];}")
        PrintLine(2, "                        else{OUTC[0][((m-j)/14)+12+q]=255;}")
        PrintLine(2, "                    }")
        PrintLine(2, "                }")
        PrintLine(2, "            }")

        PrintLine(2)

        PrintLine(2, "        }")

        PrintLine(2)

        PrintLine(2, "    }")

        PrintLine(2)
        PrintLine(2)

        ' This is the only value the emitted function returns. Results reach the caller only
        ' through the arrays it wrote.
        PrintLine(2, "    return 0;")

        PrintLine(2, "}")

        ' Both are set to 1 once here and are not reset between the nine calls below.
        nxt = 1 : lp = 1

        ' Each call is preceded by a, level and srce. The a values match the level sizes used in
        ' the random-stim bounds, and srce runs 0..8 in the same level order as the random-stim
        ' loops. Because file 2 is still open, anything these calls print to it follows the
        ' function's closing brace.
        a = 1024 : level = "IN_A" : srce = 0 : nloop()
        a = 1024 : level = "OUTA" : srce = 1 : nloop()
        a = 4096 : level = "IN_B" : srce = 2 : nloop()
        a = 4096 : level = "OUTB" : srce = 3 : nloop()
        a = 16384 : level = "IN_C" : srce = 4 : nloop()
        a = 16384 : level = "OUTC" : srce = 5 : nloop()
        a = 65536 : level = "IN_D" : srce = 6 : nloop()
        a = 65536 : level = "OUTD" : srce = 7 : nloop()
        a = 65536 : level = "ASSC" : srce = 8 : nloop()

        ' The file is closed only after all nine calls, so the generated file is complete only
        ' once this line runs.
        FileClose(2)
        ' This is reached only if every write and call above returned normally.
        Label3.Text = "OK"
    End Sub

End Class
