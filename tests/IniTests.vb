Imports Xunit
Imports space_invaders2

Public Class IniTests
	<Fact>
	Public Sub WritesAndReadsKeys()
		Dim file = IO.Path.GetTempFileName()
		writeini("Scores", "best", "1", file)
		writeini("Player", "name", "ann", file)
		' Writing the same key again should replace 1, so the read below expects 2.
		writeini("Scores", "best", "2", file)
		Assert.Equal("2", LitDansFichierIni("Scores", "best", file))
		Assert.Equal("ann", LitDansFichierIni("Player", "name", file))
		Assert.True(SetSection(file, "Player", "level=3"))
		Assert.Equal("3", LitDansFichierIni("Player", "level", file))
		' SetSection should replace the whole section, so name is gone and the default comes back.
		Assert.Equal("-", LitDansFichierIni("Player", "name", file, "-"))
	End Sub
End Class
