' Writes C source text to file number 2, which must already be open for output. Each block emits
' statements that raise cells of the IN_, OUT and ASSC arrays by g238, and stops them at 255. The
' field level chooses the block family, and the current value of i chooses the slot. Every emitted
' index is built from the sum of the generated code's own i and the current i, which is written in
' as a literal. Upward links multiply that sum by 4, 16 or 64, and downward links divide it by the
' same factors. Taken together, the indices tie each IN_A or OUTA cell to one ASSC cell.
Partial Public Class braintyper

	''' <summary>
	''' The If blocks below are independent, so one call can emit several of them. For IN_C, OUTC,
	''' IN_D and OUTD, both the upward block and the downward block further on are written, in file
	''' order. A level or i that matches no block writes nothing.
	''' </summary>
	Sub autoAOMt()

' The VB test on i decides only whether text is written at all. The emitted statements carry no
' guard of their own, so they run whenever the generated code reaches them.
If (level = "IN_A" And i Mod 4 = 3) Then
' TAB(4) and TAB(75) set output columns, so the trailing // notes line up in the generated file.
PrintLine(2) : PrintLine(2, TAB(4), "//assoc web autoAOMt Collat freq telegraph:", TAB(75), "//IN_A %4=3 n3")
' Saturating add: when cell plus g238 stays under 256 it is added, otherwise the cell is set to
' 255, which keeps every cell in 0 to 255. Example with the sum 7: IN_B index (7-3)*4+3 = 19, IN_C
' index 67, IN_D index 259, ASSC index 67.
PrintLine(2, "        if(IN_B[0][((i+" & i & "-3)*4)+3]+g238<256)", TAB(75), "//assc web AOM A UP")
PrintLine(2, "        {IN_B[0][((i+" & i & "-3)*4)+3]=IN_B[0][((i+" & i & "-3)*4)+3]+g238;}")
PrintLine(2, "        else {IN_B[0][((i+" & i & "-3)*4)+3]=255;}") : PrintLine(2)
PrintLine(2, "        if(IN_C[0][((i+" & i & "-3)*16)+3]+g238<256)", TAB(75), "//assc web AOM A UP")
PrintLine(2, "        {IN_C[0][((i+" & i & "-3)*16)+3]=IN_C[0][((i+" & i & "-3)*16)+3]+g238;}")
PrintLine(2, "        else {IN_C[0][((i+" & i & "-3)*16)+3]=255;}") : PrintLine(2)
PrintLine(2, "        if(IN_D[0][((i+" & i & "-3)*64)+3]+g238<256)", TAB(75), "//assc web AOM A UP")
PrintLine(2, "        {IN_D[0][((i+" & i & "-3)*64)+3]=IN_D[0][((i+" & i & "-3)*64)+3]+g238;}")
PrintLine(2, "        else {IN_D[0][((i+" & i & "-3)*64)+3]=255;}") : PrintLine(2)
' The inbound side of ASSC starts at 0, and this index equals the IN_C index for the same sum.
PrintLine(2, "        if(ASSC[0][((i+" & i & "-3)*16)+3]+g238<256)", TAB(75), "//assc web AOM A UP")
PrintLine(2, "        {ASSC[0][((i+" & i & "-3)*16)+3]=ASSC[0][((i+" & i & "-3)*16)+3]+g238;}")
PrintLine(2, "        else {ASSC[0][((i+" & i & "-3)*16)+3]=255;}") : PrintLine(2)
End If

' This mirrors the IN_A block using the OUT arrays. The only difference is that the ASSC index is
' shifted into the outbound range.
If (level = "OUTA" And i Mod 4 = 3) Then
PrintLine(2) : PrintLine(2, TAB(4), "//assoc web autoAOMt Collat freq telegraph:", TAB(75), "//OUTA %4=3 n3")
PrintLine(2, "        if(OUTB[0][((i+" & i & "-3)*4)+3]+g238<256)", TAB(75), "//assc web AOM A UP")
PrintLine(2, "        {OUTB[0][((i+" & i & "-3)*4)+3]=OUTB[0][((i+" & i & "-3)*4)+3]+g238;}")
PrintLine(2, "        else {OUTB[0][((i+" & i & "-3)*4)+3]=255;}") : PrintLine(2)
PrintLine(2, "        if(OUTC[0][((i+" & i & "-3)*16)+3]+g238<256)", TAB(75), "//assc web AOM A UP")
PrintLine(2, "        {OUTC[0][((i+" & i & "-3)*16)+3]=OUTC[0][((i+" & i & "-3)*16)+3]+g238;}")
PrintLine(2, "        else {OUTC[0][((i+" & i & "-3)*16)+3]=255;}") : PrintLine(2)
PrintLine(2, "        if(OUTD[0][((i+" & i & "-3)*64)+3]+g238<256)", TAB(75), "//assc web AOM A UP")
PrintLine(2, "        {OUTD[0][((i+" & i & "-3)*64)+3]=OUTD[0][((i+" & i & "-3)*64)+3]+g238;}")
PrintLine(2, "        else {OUTD[0][((i+" & i & "-3)*64)+3]=255;}") : PrintLine(2)
' 49155 is 49152 plus slot 3, so OUTA with sum 7 raises ASSC 49219, which is 67 plus 49152.
PrintLine(2, "        if(ASSC[0][((i+" & i & "-3)*16)+49155]+g238<256)", TAB(75), "//assc web AOM A UP")
PrintLine(2, "        {ASSC[0][((i+" & i & "-3)*16)+49155]=ASSC[0][((i+" & i & "-3)*16)+49155]+g238;}")
PrintLine(2, "        else {ASSC[0][((i+" & i & "-3)*16)+49155]=255;}") : PrintLine(2)
End If

' IN_B with sum 19 (19 mod 16 = 3) reaches IN_C 67, IN_D 259 and ASSC 67. These are the same cells
' the IN_A block reaches with sum 7.
If (level = "IN_B" And i Mod 16 = 3) Then
PrintLine(2) : PrintLine(2, TAB(4), "//assoc web autoAOMt Collat freq telegraph:", TAB(75), "//IN_B %16=3 n3")
PrintLine(2, "        if(IN_C[0][((i+" & i & "-3)*4)+3]+g238<256)", TAB(75), "//assc web AOM B UP")
PrintLine(2, "        {IN_C[0][((i+" & i & "-3)*4)+3]=IN_C[0][((i+" & i & "-3)*4)+3]+g238;}")
PrintLine(2, "        else {IN_C[0][((i+" & i & "-3)*4)+3]=255;}") : PrintLine(2)
PrintLine(2, "        if(IN_D[0][((i+" & i & "-3)*16)+3]+g238<256)", TAB(75), "//assc web AOM B UP")
PrintLine(2, "        {IN_D[0][((i+" & i & "-3)*16)+3]=IN_D[0][((i+" & i & "-3)*16)+3]+g238;}")
PrintLine(2, "        else {IN_D[0][((i+" & i & "-3)*16)+3]=255;}") : PrintLine(2)
' Here IN_B scales by 4 to reach ASSC, and IN_A scales by 16. Both therefore land on the same ASSC
' cell, since they are one level apart.
PrintLine(2, "        if(ASSC[0][((i+" & i & "-3)*4)+3]+g238<256)", TAB(75), "//assc web AOM B UP")
PrintLine(2, "        {ASSC[0][((i+" & i & "-3)*4)+3]=ASSC[0][((i+" & i & "-3)*4)+3]+g238;}")
PrintLine(2, "        else {ASSC[0][((i+" & i & "-3)*4)+3]=255;}") : PrintLine(2)
End If

If (level = "OUTB" And i Mod 16 = 3) Then
PrintLine(2) : PrintLine(2, TAB(4), "//assoc web autoAOMt Collat freq telegraph:", TAB(75), "//OUTB %16=3 n3")
PrintLine(2, "        if(OUTC[0][((i+" & i & "-3)*4)+3]+g238<256)", TAB(75), "//assc web AOM B UP")
PrintLine(2, "        {OUTC[0][((i+" & i & "-3)*4)+3]=OUTC[0][((i+" & i & "-3)*4)+3]+g238;}")
PrintLine(2, "        else {OUTC[0][((i+" & i & "-3)*4)+3]=255;}") : PrintLine(2)
PrintLine(2, "        if(OUTD[0][((i+" & i & "-3)*16)+3]+g238<256)", TAB(75), "//assc web AOM B UP")
PrintLine(2, "        {OUTD[0][((i+" & i & "-3)*16)+3]=OUTD[0][((i+" & i & "-3)*16)+3]+g238;}")
PrintLine(2, "        else {OUTD[0][((i+" & i & "-3)*16)+3]=255;}") : PrintLine(2)
PrintLine(2, "        if(ASSC[0][((i+" & i & "-3)*4)+49155]+g238<256)", TAB(75), "//assc web AOM B UP")
PrintLine(2, "        {ASSC[0][((i+" & i & "-3)*4)+49155]=ASSC[0][((i+" & i & "-3)*4)+49155]+g238;}")
PrintLine(2, "        else {ASSC[0][((i+" & i & "-3)*4)+49155]=255;}") : PrintLine(2)
End If

' The emitted guard narrows the VB test from 16 to 64, so only slot 3 of each 64-cell block fires.
If (level = "IN_C" And i Mod 16 = 3) Then
PrintLine(2) : PrintLine(2, TAB(4), "//assoc web autoAOMt Collat freq telegraph:", TAB(75), "//IN_C %16=3 n3")
PrintLine(2, "        if((i+" & i & ")%64==3){")
PrintLine(2, "        if(IN_D[0][((i+" & i & "-3)*4)+3]+g238<256)", TAB(75), "//assc web AOM C UP")
PrintLine(2, "        {IN_D[0][((i+" & i & "-3)*4)+3]=IN_D[0][((i+" & i & "-3)*4)+3]+g238;}")
PrintLine(2, "        else {IN_D[0][((i+" & i & "-3)*4)+3]=255;}") : PrintLine(2)
' IN_C indexes ASSC with the sum unchanged, because both arrays step by 16 from IN_A. For example,
' sum 67 raises ASSC 67.
PrintLine(2, "        if(ASSC[0][i+" & i & "]+g238<256)", TAB(75), "//assc web AOM C UP")
PrintLine(2, "        {ASSC[0][i+" & i & "]=ASSC[0][i+" & i & "]+g238;}")
PrintLine(2, "        else {ASSC[0][i+" & i & "]=255;}")
PrintLine(2, "                       }") : PrintLine(2)
End If

If (level = "OUTC" And i Mod 16 = 3) Then
PrintLine(2) : PrintLine(2, TAB(4), "//assoc web autoAOMt Collat freq telegraph:", TAB(75), "//OUTC %16=3 n3")
PrintLine(2, "        if((i+" & i & ")%64==3){")
PrintLine(2, "        if(OUTD[0][((i+" & i & "-3)*4)+3]+g238<256)", TAB(75), "//assc web AOM C UP")
PrintLine(2, "        {OUTD[0][((i+" & i & "-3)*4)+3]=OUTD[0][((i+" & i & "-3)*4)+3]+g238;}")
PrintLine(2, "        else {OUTD[0][((i+" & i & "-3)*4)+3]=255;}") : PrintLine(2)
' 49152 moves the IN_C-style index into the outbound range of ASSC.
PrintLine(2, "        if(ASSC[0][i+" & i & "+49152]+g238<256)", TAB(75), "//assc web AOM C UP")
PrintLine(2, "        {ASSC[0][i+" & i & "+49152]=ASSC[0][i+" & i & "+49152]+g238;}")
PrintLine(2, "        else {ASSC[0][i+" & i & "+49152]=255;}")
PrintLine(2, "                       }") : PrintLine(2)
End If

' IN_D with sum 259 passes the %256 guard, and (259-3)/4+3 gives ASSC 67. The division is exact
' because the guard makes the sum minus 3 a multiple of 256.
If (level = "IN_D" And i Mod 16 = 3) Then
PrintLine(2) : PrintLine(2, TAB(4), "//assoc web autoAOMt Collat freq telegraph:", TAB(75), "//IN_D %16=3 n3")
PrintLine(2, "        if((i+" & i & ")%256==3){")
PrintLine(2, "        if(ASSC[0][((i+" & i & "-3)/4)+3]+g238<256)", TAB(75), "//assc web AOM D UP")
PrintLine(2, "        {ASSC[0][((i+" & i & "-3)/4)+3]=ASSC[0][((i+" & i & "-3)/4)+3]+g238;}")
PrintLine(2, "        else {ASSC[0][((i+" & i & "-3)/4)+3]=255;}")
PrintLine(2, "                       }") : PrintLine(2)
End If

If (level = "OUTD" And i Mod 16 = 3) Then
PrintLine(2) : PrintLine(2, TAB(4), "//assoc web autoAOMt Collat freq telegraph:", TAB(75), "//OUTD %16=3 n3")
PrintLine(2, "        if((i+" & i & ")%256==3){")
' This is the outbound form of the IN_D link, offset by 49152.
PrintLine(2, "        if(ASSC[0][((i+" & i & "-3)/4)+49155]+g238<256)", TAB(75), "//assc web AOM D UP")
PrintLine(2, "        {ASSC[0][((i+" & i & "-3)/4)+49155]=ASSC[0][((i+" & i & "-3)/4)+49155]+g238;}")
PrintLine(2, "        else {ASSC[0][((i+" & i & "-3)/4)+49155]=255;}")
PrintLine(2, "                       }") : PrintLine(2)
End If

' This block emits the links inside ASSC itself. It also emits the link from its slot-35 cells
' back down to IN_D and OUTD.
If (level = "ASSC" And i Mod 16 = 3) Then
PrintLine(2) : PrintLine(2, TAB(4), "//assoc web autoAOMt Collat freq telegraph:", TAB(75), "//ASSC %16=3 n3")
' Only the inbound range below 16384 is handled here. The range above 49151 is handled further on.
PrintLine(2, "        if((i+" & i & ")<16384){")

PrintLine(2, "        if((i+" & i & ")%64==3){")

PrintLine(2) : 'IHI1  3/64 -> 35/64
' Slot 3 of each 64-cell block raises slot 35 of the same block. For example, ASSC 67 raises ASSC
' 99.
PrintLine(2, "        if(ASSC[0][i+" & i & "+32]+g238<256)", TAB(75), "//AOM IHI1 ASSC IHI1")
PrintLine(2, "        {ASSC[0][i+" & i & "+32]=ASSC[0][i+" & i & "+32]+g238;}")
PrintLine(2, "        else {ASSC[0][i+" & i & "+32]=255;}")
PrintLine(2, "                       }")

PrintLine(2, "        if((i+" & i & ")%64==35){")

' Slot 35 feeds down to IN_D. ASSC 99 gives (99-35)*4+131 = 387, and IN_D 387 passes the %256==131
' guard below. This closes the loop back to IN_A 7.
PrintLine(2, "        if(IN_D[0][((i+" & i & "-35)*4)+131]+g238<256)", TAB(75), "//AOM IHI1 ASSC DN")
PrintLine(2, "        {IN_D[0][((i+" & i & "-35)*4)+131]=IN_D[0][((i+" & i & "-35)*4)+131]+g238;}")
PrintLine(2, "        else {IN_D[0][((i+" & i & "-35)*4)+131]=255;}")
PrintLine(2, "                        }")

PrintLine(2, "                       }")
PrintLine(2)

' The outbound range starts at 49152 and follows the same slot-3 to slot-35 pattern as the inbound
' range.
PrintLine(2, "        if((i+" & i & ")>49151){")
PrintLine(2, "        if((i+" & i & ")%64==3){")

PrintLine(2) : 'OHI1  3/64 -> 35/64
PrintLine(2, "        if(ASSC[0][i+" & i & "+32]+g238<256)", TAB(75), "//AOM OHI1 ASSC OHI1")
PrintLine(2, "        {ASSC[0][i+" & i & "+32]=ASSC[0][i+" & i & "+32]+g238;}")
PrintLine(2, "        else {ASSC[0][i+" & i & "+32]=255;}")
PrintLine(2, "                       }")

PrintLine(2, "        if((i+" & i & ")%64==35){")

' 49187 is 49152 plus 35, so ASSC 49187 maps to OUTD 131.
PrintLine(2, "        if(OUTD[0][((i+" & i & "-49187)*4)+131]+g238<256)", TAB(75), "//AOM OHI1 ASSC DN")
PrintLine(2, "        {OUTD[0][((i+" & i & "-49187)*4)+131]=OUTD[0][((i+" & i & "-49187)*4)+131]+g238;}")
PrintLine(2, "        else {OUTD[0][((i+" & i & "-49187)*4)+131]=255;}")
PrintLine(2, "                        }")

PrintLine(2, "                       }")
PrintLine(2)
'^OHI1  3/64 -> 35/64

PrintLine(2) : PrintLine(2, "        if((i+" & i & ")%64==35){")
PrintLine(2)

' Inside the 35 mod 64 guard opened just above, the middle ranges feed back onto the outer ones.
' 16384 to 32767 moves down by 16384 onto IHI1, and 32768 to 49151 moves up by 16384 onto OHI1.
' The outer ranges' own links down to IN_D and OUTD are written once, above. The guard is closed
' by the last brace written in this block.
PrintLine(2, "        if(((i+" & i & ")>16383) && ((i+" & i & ")<32768)){")

' For example, sum 16419, which is 16384 plus 35, raises ASSC 35. ASSC 35 is a slot-35 cell of the
' inbound range.
PrintLine(2, "        if(ASSC[0][i+" & i & "-16384]+g238<256)", TAB(75), "//AOM IHI2 ASSC DN")
PrintLine(2, "        {ASSC[0][i+" & i & "-16384]=ASSC[0][i+" & i & "-16384]+g238;}")
PrintLine(2, "        else {ASSC[0][i+" & i & "-16384]=255;}")
PrintLine(2, "                                          }")

PrintLine(2)
PrintLine(2, "        if(((i+" & i & ")>32767) && ((i+" & i & ")<49152)){")

' For example, sum 32803, which is 32768 plus 35, raises ASSC 49187. That is the cell that feeds
' OUTD 131.
PrintLine(2, "        if(ASSC[0][i+" & i & "+16384]+g238<256)", TAB(75), "//AOM OHI2 ASSC DN")
PrintLine(2, "        {ASSC[0][i+" & i & "+16384]=ASSC[0][i+" & i & "+16384]+g238;}")
PrintLine(2, "        else {ASSC[0][i+" & i & "+16384]=255;}")
PrintLine(2, "                                          }")

PrintLine(2)
PrintLine(2, "                        }")

PrintLine(2)

End If

' This second IN_D block emits the downward links. It fires on the same VB test as the upward
' block earlier, so both are written for one call.
If (level = "IN_D" And i Mod 16 = 3) Then
PrintLine(2) : PrintLine(2, TAB(4), "//assoc web autoAOMt Collat freq telegraph:", TAB(75), "//IN_D %16=3 n3")
' 131 is slot 3 of the sixth 16-cell group within a 256 block. That is where ASSC slot 35 lands,
' as traced above.
PrintLine(2, "        if((i+" & i & ")%256==131){")
' With sum 387, the three targets are IN_C 99, IN_B 27 and IN_A 7. Each division is exact because
' the guard makes the sum minus 131 a multiple of 256.
PrintLine(2, "        if(IN_C[0][((i+" & i & "-131)/4)+35]+g238<256)", TAB(75), "//assc web AOM D DN")
PrintLine(2, "        {IN_C[0][((i+" & i & "-131)/4)+35]=IN_C[0][((i+" & i & "-131)/4)+35]+g238;}")
PrintLine(2, "        else {IN_C[0][((i+" & i & "-131)/4)+35]=255;}") : PrintLine(2)
' The offsets 35 and 11 are the slot positions this chain uses at each level, so IN_B 27 is the
' IN_B-level step of the same chain.
PrintLine(2, "        if(IN_B[0][((i+" & i & "-131)/16)+11]+g238<256)", TAB(75), "//assc web AOM D DN")
PrintLine(2, "        {IN_B[0][((i+" & i & "-131)/16)+11]=IN_B[0][((i+" & i & "-131)/16)+11]+g238;}")
PrintLine(2, "        else {IN_B[0][((i+" & i & "-131)/16)+11]=255;}") : PrintLine(2)
PrintLine(2, "        if(IN_A[0][((i+" & i & "-131)/64)+3]+g238<256)", TAB(75), "//assc web AOM D DN")
PrintLine(2, "        {IN_A[0][((i+" & i & "-131)/64)+3]=IN_A[0][((i+" & i & "-131)/64)+3]+g238;}")
PrintLine(2, "        else {IN_A[0][((i+" & i & "-131)/64)+3]=255;}")
PrintLine(2, "                          }") : PrintLine(2)
End If

If (level = "OUTD" And i Mod 16 = 3) Then
PrintLine(2) : PrintLine(2, TAB(4), "//assoc web autoAOMt Collat freq telegraph:", TAB(75), "//OUTD %16=3 n3")
PrintLine(2, "        if((i+" & i & ")%256==131){")
PrintLine(2, "        if(OUTC[0][((i+" & i & "-131)/4)+35]+g238<256)", TAB(75), "//assc web AOM D DN")
PrintLine(2, "        {OUTC[0][((i+" & i & "-131)/4)+35]=OUTC[0][((i+" & i & "-131)/4)+35]+g238;}")
PrintLine(2, "        else {OUTC[0][((i+" & i & "-131)/4)+35]=255;}") : PrintLine(2)
PrintLine(2, "        if(OUTB[0][((i+" & i & "-131)/16)+11]+g238<256)", TAB(75), "//assc web AOM D DN")
PrintLine(2, "        {OUTB[0][((i+" & i & "-131)/16)+11]=OUTB[0][((i+" & i & "-131)/16)+11]+g238;}")
PrintLine(2, "        else {OUTB[0][((i+" & i & "-131)/16)+11]=255;}") : PrintLine(2)
PrintLine(2, "        if(OUTA[0][((i+" & i & "-131)/64)+3]+g238<256)", TAB(75), "//assc web AOM D DN")
PrintLine(2, "        {OUTA[0][((i+" & i & "-131)/64)+3]=OUTA[0][((i+" & i & "-131)/64)+3]+g238;}")
PrintLine(2, "        else {OUTA[0][((i+" & i & "-131)/64)+3]=255;}")
PrintLine(2, "                          }") : PrintLine(2)
End If

' IN_C with sum 99 passes the %64==35 guard. It reaches IN_B 27 and IN_A 7, which are the same
' cells as the IN_D chain.
If (level = "IN_C" And i Mod 16 = 3) Then
PrintLine(2) : PrintLine(2, TAB(4), "//assoc web autoAOMt Collat freq telegraph:", TAB(75), "//IN_C %16=3 n3")
PrintLine(2, "        if((i+" & i & ")%64==35){")
' The sum minus 35 is a multiple of 64 under the guard, so dividing by 4 and by 16 leaves no
' remainder.
PrintLine(2, "        if(IN_B[0][((i+" & i & "-35)/4)+11]+g238<256)", TAB(75), "//assc web AOM C DN")
PrintLine(2, "        {IN_B[0][((i+" & i & "-35)/4)+11]=IN_B[0][((i+" & i & "-35)/4)+11]+g238;}")
PrintLine(2, "        else {IN_B[0][((i+" & i & "-35)/4)+11]=255;}") : PrintLine(2)
PrintLine(2, "        if(IN_A[0][((i+" & i & "-35)/16)+3]+g238<256)", TAB(75), "//assc web AOM C DN")
PrintLine(2, "        {IN_A[0][((i+" & i & "-35)/16)+3]=IN_A[0][((i+" & i & "-35)/16)+3]+g238;}")
PrintLine(2, "        else {IN_A[0][((i+" & i & "-35)/16)+3]=255;}")
PrintLine(2, "                          }") : PrintLine(2)
End If

If (level = "OUTC" And i Mod 16 = 3) Then
PrintLine(2) : PrintLine(2, TAB(4), "//assoc web autoAOMt Collat freq telegraph:", TAB(75), "//OUTC %16=3 n3")
PrintLine(2, "        if((i+" & i & ")%64==35){")
PrintLine(2, "        if(OUTB[0][((i+" & i & "-35)/4)+11]+g238<256)", TAB(75), "//assc web AOM C DN")
PrintLine(2, "        {OUTB[0][((i+" & i & "-35)/4)+11]=OUTB[0][((i+" & i & "-35)/4)+11]+g238;}")
PrintLine(2, "        else {OUTB[0][((i+" & i & "-35)/4)+11]=255;}") : PrintLine(2)
PrintLine(2, "        if(OUTA[0][((i+" & i & "-35)/16)+3]+g238<256)", TAB(75), "//assc web AOM C DN")
PrintLine(2, "        {OUTA[0][((i+" & i & "-35)/16)+3]=OUTA[0][((i+" & i & "-35)/16)+3]+g238;}")
PrintLine(2, "        else {OUTA[0][((i+" & i & "-35)/16)+3]=255;}")
PrintLine(2, "                          }") : PrintLine(2)
End If

' Unlike the IN_C and IN_D down links, no guard is emitted here. Only the VB test on i decides
' whether the statement is written.
If (level = "IN_B" And i Mod 16 = 11) Then
PrintLine(2) : PrintLine(2, TAB(4), "//assoc web autoAOMt Collat freq telegraph:", TAB(75), "//IN_B %16=11 n3")
' IN_B with sum 27 gives (27-11)/4+3, which is IN_A 7. This matches the cell reached from IN_C 99
' and IN_D 387.
PrintLine(2, "        if(IN_A[0][((i+" & i & "-11)/4)+3]+g238<256)", TAB(75), "//assc web AOM B DN")
PrintLine(2, "        {IN_A[0][((i+" & i & "-11)/4)+3]=IN_A[0][((i+" & i & "-11)/4)+3]+g238;}")
PrintLine(2, "        else {IN_A[0][((i+" & i & "-11)/4)+3]=255;}") : PrintLine(2)
End If

' This is the outbound form of the IN_B down link, writing to OUTA with the same arithmetic.
If (level = "OUTB" And i Mod 16 = 11) Then
PrintLine(2) : PrintLine(2, TAB(4), "//assoc web autoAOMt Collat freq telegraph:", TAB(75), "//OUTB %16=11 n3")
PrintLine(2, "        if(OUTA[0][((i+" & i & "-11)/4)+3]+g238<256)", TAB(75), "//assc web AOM B DN")
PrintLine(2, "        {OUTA[0][((i+" & i & "-11)/4)+3]=OUTA[0][((i+" & i & "-11)/4)+3]+g238;}")
PrintLine(2, "        else {OUTA[0][((i+" & i & "-11)/4)+3]=255;}") : PrintLine(2)
End If

End Sub

End Class 'braintyper
