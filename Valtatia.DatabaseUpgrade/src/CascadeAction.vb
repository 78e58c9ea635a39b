''' <summary>
''' What a foreign key does to the child rows when the referenced row is deleted or updated. The
''' values are those that sys.foreign_keys reports in delete/update_referential_action, and the
''' names are the ones a schema file's ForeignKey element carries.
''' </summary>
Public Enum CascadeAction
    NoAction = 0
    Cascade = 1
    SetNull = 2
    SetDefault = 3
End Enum
