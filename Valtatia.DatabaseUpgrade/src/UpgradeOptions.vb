''' <summary>
''' Groups Boolean switches for tables, columns, primary keys, foreign keys and indexes, each
''' settable on its own, and a new instance has every switch on except IndexesRemoveOld, which must
''' be set to True explicitly.
''' </summary>
Public Class UpgradeOptions
  Public Property TablesAddNew As Boolean = True
  Public Property ColumnsAddNew As Boolean = True
  Public Property ColumnsAlterDataType As Boolean = True
  Public Property ColumnsSetDefaultValue As Boolean = True
  Public Property ColumnsSetNullable As Boolean = True
  Public Property ColumnsSetIdentity As Boolean = True
  Public Property PrimaryKeysAddNew As Boolean = True
  Public Property PrimaryKeysRemoveOld As Boolean = True
  Public Property ForeignKeysAddNew As Boolean = True
  Public Property ForeignKeysAdjustExisting As Boolean = True
  Public Property ForeignKeysRemoveOld As Boolean = True
  Public Property IndexesAddNew As Boolean = True
  Public Property IndexesAdjustExisting As Boolean = True
  Public Property IndexesRemoveOld As Boolean = False

End Class
