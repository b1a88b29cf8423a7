' Lists caption colour choices; Defalt comes first, so it holds the value zero.
Namespace NetzFrame.Desk.Controls4
	<Serializable()> _
	Public Enum Caption_Color
		Defalt
		Black
		Purple
		Blue
		Green
		Brown
		Red
	End Enum
End Namespace
