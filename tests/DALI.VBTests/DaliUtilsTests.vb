Imports DaliUtils

Public Class DaliUtilsTests
    ''' <summary>
    ''' xUnit builds a new test class instance for each Fact, so every test gets its own modDALI and
    ''' none depends on another.
    ''' </summary>
    Private ReadOnly m_Dali As New modDALI()

    <Fact>
    Public Sub LevelTextShowsPercentAndNamedLevels()
        Assert.Equal("100%", m_Dali.ArcLevelPercent(254))
        Assert.Equal("-", m_Dali.ArcLevelPercent(255))
        ' 255 gives "-" instead of a percent, 254 gives "100%", and 1 gives "00.100%". ArcLevel
        ' turns "100%" back into 254.
        Assert.Equal("00.100%", m_Dali.ArcLevelPercent(1))
        Assert.Equal(CByte(254), m_Dali.ArcLevel("100%"))
        Assert.Equal("OFF", m_Dali.LevelText(0, 0))
        Assert.Equal("Scene1", m_Dali.LevelText(0, 16))
        Assert.Equal("Unknown", m_Dali.LevelText(0, 7))
    End Sub

    <Fact>
    Public Sub FadeTextsPrefixCodeBeforeUnits()
        ' With both flags True the code comes first as two digits and a colon, as in 7 giving "07:
        ' 44.725 steps/sec". Codes 0 and 16 give words instead.
        Assert.Equal("07: 44.725 steps/sec", m_Dali.FadeRateText(7, True, True))
        Assert.Equal("None", m_Dali.FadeRateText(0))
        Assert.Equal("04: 2.000 sec", m_Dali.FadeTimeText(4, True, True))
        Assert.Equal("Invalid", m_Dali.FadeTimeText(16))
    End Sub

    <Fact>
    Public Sub DeviceTypeAndStatusTexts()
        Assert.Equal("DALI Emergency", m_Dali.DeviceTypeText(1))
        Assert.Equal("Unknown Device Type 9", m_Dali.DeviceTypeText(9))
        Assert.Equal("ON", m_Dali.StatusText(4))
        ' StatusText joins flag names with commas: 3 gives two faults plus OFF, while &HC4 adds
        ' two names to ON.
        Assert.Equal("BALLAST ERROR, LAMP FAILURE, OFF", m_Dali.StatusText(3))
        Assert.Equal("ON, MISSING SHORT ADDRESS, POWER FAILURE", m_Dali.StatusText(&HC4))
    End Sub
End Class
