''' <summary>
''' How a ucHiCalendarBox shows its dates: one month, or the 12 months of a year.
''' </summary>
Public Enum HiCalendarBoxViewType
    MonthView
    YearView
End Enum

''' <summary>
''' Which weekday caption set GetWeekDayText returns: "S", "SUN" or "Sunday".
''' </summary>
Public Enum WeekDayTextStyle
    OneCharacter
    ThreeCharacter
    FullCharacter
End Enum

''' <summary>
''' A day cell of a month grid either belongs to the grid's month or is a leading or trailing day
''' of the month before or after.
''' </summary>
Public Enum HicalendarMonthCellType
    InMonthCell
    OutMonthCell
End Enum
