Imports Xunit

Public Class Script2exeTests
	' Starts the built program as its users do, in the folder that holds App.dll and the shipped
	' lists, with mawk.exe found on PATH, and returns what it prints on standard output. The text
	' file's name holds a space, as a user's may.
	Private Shared Function Run(text As String) As String
		Dim textFile As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() + " patent.txt")
		File.WriteAllText(textFile, text)
		' The ProcessStartInfo overload that takes an argument list passes each argument
		' separately, so the space in the text file's path needs no manual quoting. The two list
		' names are relative and are found through WorkingDirectory.
		Dim info As New ProcessStartInfo("dotnet", {"App.dll", "NOISE.txt", "BIGNOISE.txt", textFile})
		info.WorkingDirectory = AppContext.BaseDirectory
		info.UseShellExecute = False
		info.RedirectStandardOutput = True
		Using proc As Process = Process.Start(info)
			' Output is read to the end before WaitForExit, because waiting first can stall once
			' the child fills the redirected pipe.
			Dim output As String = proc.StandardOutput.ReadToEnd()
			proc.WaitForExit()
			File.Delete(textFile)
			Return output
		End Using
	End Function

	Private Shared Function Lines(ParamArray items As String()) As String
		' Every item ends with one LF, the last one included, so the exact string comparison also
		' checks the final newline. An empty item gives a blank line.
		Return String.Join(vbLf, items) + vbLf
	End Function

	<Fact>
	Public Sub PrintsPartsThenFigures()
		Dim output As String = Run(Lines(
			"Brief Description of the Drawings",
			"FIG. 1 is a side view of a bicycle. FIGS. 2 and 12 show the drive unit.",
			"Description of the Preferred Embodiment",
			"Referring to FIG. 1, the bicycle frame 10 carries a front wheel 12 and a rear wheel 14.",
			"The drive unit 100 includes a chain ring 20 and a pedal crank 22.",
			"As shown in FIG. 12, said chain ring 20 drives the rear wheel 14 through a chain 9."))
		' Parts are sorted by number, so 9 comes before 10. The repeated "chain ring 20" appears
		' once. "FIGS. 2 and 12" yields both 2 and 12, and figure numbers are padded to four
		' characters.
		Assert.Equal(Lines(
			"9" + vbTab + "chain 9",
			"10" + vbTab + "bicycle frame 10",
			"12" + vbTab + "front wheel 12",
			"14" + vbTab + "rear wheel 14",
			"20" + vbTab + "chain ring 20",
			"22" + vbTab + "pedal crank 22",
			"100" + vbTab + "drive unit 100",
			"",
			"========== FIGS ===============",
			"",
			"   1 FIG.1",
			"   2 FIG.2",
			"  12 FIG.12"), output)
	End Sub

	<Fact>
	Public Sub AppliesTheRulesOfBothLists()
		Dim output As String = Run(Lines(
			"The hub 100 gear 16 turns, and the gear 16 drives the wheel 8.",
			"A motor 5 can drive shaft 6, and said housing 80 holds the lever 30 of claim 2.",
			"FIGS. 2 and 3 show it, and FIG. 2 shows more."))
		' The expected output drops the article in "A motor 5" and prints "gear 16" once. It
		' leaves out "claim 2", and figure 2 is listed once although it is cited twice.
		Assert.Equal(Lines(
			"5" + vbTab + "motor 5",
			"6" + vbTab + "shaft 6",
			"8" + vbTab + "wheel 8",
			"16" + vbTab + "gear 16",
			"30" + vbTab + "lever 30",
			"80" + vbTab + "housing 80",
			"100" + vbTab + "hub 100",
			"",
			"========== FIGS ===============",
			"",
			"   2 FIG.2",
			"   3 FIG.3"), output)
	End Sub
End Class
