Imports space_invaders2
Module Example
	Sub Main(args As String())
		' Arguments are the ini path, the new best score and the player name, in that order.
		Dim file As String = args(0)
		Console.WriteLine("best score: " & LitDansFichierIni("Scores", "best", file, "none"))
		' writeini takes the value before the file path.
		writeini("Scores", "best", args(1), file)
		SetSection(file, "Player", "name=" & args(2))
		Console.WriteLine("now: " & LitDansFichierIni("Scores", "best", file) & " by " & LitDansFichierIni("Player", "name", file))
		TirLaser()
		Explosion()
		arrivee_tanker()
		AlienMarche()
		Threading.Thread.Sleep(1000)
	End Sub
End Module
