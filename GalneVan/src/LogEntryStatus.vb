''' <summary>
''' Marks an entry as new, updated or deleted, numbered 0 through 2.
''' </summary>
Public Enum LogEntryStatus

	[New] = 0
	Updated = 1
	Deleted = 2

End Enum
