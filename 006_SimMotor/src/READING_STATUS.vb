''' <summary>
''' Integer-backed states 0, 1 and 2, ordered from not started, through reading, to complete.
''' </summary>
Friend Enum READING_STATUS As Integer
    NOT_START = 0
    NOW_READING = 1
    COMPLETE = 2
End Enum
