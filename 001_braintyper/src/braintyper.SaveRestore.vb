' Writes C loop text to file 2: autosavtyp emits code that copies the level[j][i] array into the
' flat dat array, and restortyp emits the reverse copy, both walking i below a and j below 32
' while k advances.
Partial Public Class braintyper
	Public Sub autosavtyp()
		PrintLine(2, "    for(i=0;i<" & a & ";i++)")
		PrintLine(2, "    {")
		PrintLine(2, "        for(j=0;j<32;j++)")
		PrintLine(2, "        {")
		PrintLine(2, "            dat[k]=", level, "[j][i];", TAB(46), "//save data to dat array")
		PrintLine(2, "            k++;")
		PrintLine(2, "        }")
		PrintLine(2, "    }")
		PrintLine(2)
	End Sub
	Public Sub restortyp()
		PrintLine(2, "    for(i=0;i<" & a & ";i++)")
		PrintLine(2, "    {")
		PrintLine(2, "        for(j=0;j<32;j++)")
		PrintLine(2, "        {")
		' The loop order matches the save loops, so each k maps back to the same cell; with a of
		' 2, k moves through 64 elements.
		PrintLine(2, "            ", level, "[j][i]=dat[k];", TAB(46), "//load data from dat array")
		PrintLine(2, "            k++;")
		PrintLine(2, "        }")
		PrintLine(2, "    }")
		PrintLine(2)
	End Sub
End Class
