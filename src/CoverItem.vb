''' <summary>
''' Abstract base storing an item's position, size, rotation and selection flag; by default it is
''' 0.3 by 0.2 at (0.1, 0.1), unrotated and unselected.
''' </summary>
Public MustInherit Class CoverItem
	Public Property RelX As Single = 0.1F
	Public Property RelY As Single = 0.1F
	Public Property RelWidth As Single = 0.3F
	Public Property RelHeight As Single = 0.2F
	Public Property RotationAngle As Single = 0.0F
	Public Property IsSelected As Boolean = False
End Class
