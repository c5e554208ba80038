''' <summary>
''' Consecutive values 0 to 6 let members compare in name-year order.
''' </summary>
Public Enum ExchangeVersions
    Ex2000 = 0
    Ex2003 = 1
    Ex2007 = 2
    Ex2010 = 3
    Ex2013 = 4
    Ex2016 = 5
    Ex2019 = 6
End Enum
