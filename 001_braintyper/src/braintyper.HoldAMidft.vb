' Writes guarded C statements to the text file opened as number 2, choosing the block from the
' fields srce and i. The current value of i is spliced in as a literal, so the emitted code tests
' (i+value) at run time. Each block sets an entry of FM[3] when its gui and modulus tests pass. At
' most one block is written per call, because the srce=8 branches need different i Mod 4 values; i
' Mod 4 = 0 writes nothing.
Partial Public Class braintyper

    ''' <summary>
    ''' Requires file number 2 to be open for output before the call, since every PrintLine here
    ''' writes to it.
    ''' </summary>
    Public Sub holdAMidft()  'special version just for Amid per lvl digital transform & rasm
        If srce = 1 And i Mod 4 = 3 Then
            PrintLine(2, "")
            PrintLine(2, "    if(gui[199]==1 && (i+" & i & ")%rasm!=rasm-1) //OUTA n3 is flagged idft source & this n3 not RAS N")
            ' The emitted index uses C integer division by 4, so four consecutive values of the
            ' sum share one FM[3] entry; with i=7 the statement indexes (i+7)/4.
            PrintLine(2, "    {FM[3][(i+" & i & ")/4]=1;} //flag the FM array, at least 1 srce is awake", TAB(75), "//lvl OUTA %4=3 n3")
            PrintLine(2, "")
        End If
        If srce = 8 And i Mod 4 = 2 Then
            PrintLine(2, "")
            PrintLine(2, "    if((i+" & i & ")%gui[202]==2){ //HI n2 density of idft srces")
            PrintLine(2, "")
            ' The emitted range tests are exclusive at both ends, covering 16384 through 32767,
            ' and TAB(75) pads the trailing comment to column 75.
            PrintLine(2, "    if((i+" & i & ")>16383 && (i+" & i & ")<32768){ //we are in IHI2", TAB(75), "//lvl ASSC %4=2 n2")
            ' Subtracting 16384 and dividing by 64 maps that range onto entries 0 to 255; a sum of
            ' 20000 gives 3616/64, truncated to 56.
            PrintLine(2, "    if(gui[201]==1){FM[3][(i+" & i & "-16384)/64]=1;} //flag the FM array, at least 1 srce is awake")
            PrintLine(2, "                                  }")
            PrintLine(2, "    if((i+" & i & ")>32767 && (i+" & i & ")<49152){ //we are in OHI2")
            PrintLine(2, "    if(gui[200]==1){FM[3][(i+" & i & "-32768)/64]=1;} //flag the FM array, at least 1 srce is awake")
            PrintLine(2, "                                  }")
            PrintLine(2, "                         }")
        End If
        If srce = 8 And i Mod 4 = 1 Then
            PrintLine(2, "")
            ' Unlike the n2 block, this test also skips the rasm-3 residue, while the n3 block
            ' below skips rasm-1.
            PrintLine(2, "    if((i+" & i & ")%gui[208]==1 && (i+" & i & ")%rasm!=rasm-3){ //n1 density of idft srces")
            PrintLine(2, "")
            PrintLine(2, "    if((i+" & i & ")>16383 && (i+" & i & ")<32768){ //we are in IHI2", TAB(75), "//lvl ASSC %4=1 n1")
            PrintLine(2, "    if(gui[211]==1){FM[3][(i+" & i & "-16384)/64]=1;} //flag the FM array, at least 1 srce is awake")
            PrintLine(2, "                                  }")
            PrintLine(2, "    if((i+" & i & ")>32767 && (i+" & i & ")<49152){ //we are in OHI2")
            PrintLine(2, "    if(gui[210]==1){FM[3][(i+" & i & "-32768)/64]=1;} //flag the FM array, at least 1 srce is awake")
            PrintLine(2, "                                  }")
            ' This brace closes the density test opened above, so the emitted braces stay
            ' balanced.
            PrintLine(2, "                                               }")
        End If
        If srce = 8 And i Mod 4 = 3 Then
            PrintLine(2, "")
            PrintLine(2, "    if((i+" & i & ")%gui[209]==3 && (i+" & i & ")%rasm!=rasm-1){ //n3 density of idft srces")
            PrintLine(2, "")
            PrintLine(2, "    if((i+" & i & ")>16383 && (i+" & i & ")<32768){ //we are in IHI2", TAB(75), "//lvl ASSC %4=3 n3")
            PrintLine(2, "    if(gui[213]==1){FM[3][(i+" & i & "-16384)/64]=1;} //flag the FM array, at least 1 srce is awake")
            PrintLine(2, "                                  }")
            PrintLine(2, "    if((i+" & i & ")>32767 && (i+" & i & ")<49152){ //we are in OHI2")
            PrintLine(2, "    if(gui[212]==1){FM[3][(i+" & i & "-32768)/64]=1;} //flag the FM array, at least 1 srce is awake")
            PrintLine(2, "                                  }")
            PrintLine(2, "                                               }")
        End If
    End Sub

End Class
