using FluorineFx.Configuration;
using Xunit;

/// <summary>Every caller gets the one shared settings object.</summary>
public class FxConfigurationTests
{
    [Fact]
    public void ValueSetThroughOneReadIsSeenThroughAnother()
    {
        FxConfiguration.Instance.ServiceName = "norvonor";
        FxConfiguration.Instance.ListenedPort = 1935;
        FxConfiguration reader = FxConfiguration.Instance;
        Assert.Equal("norvonor", reader.ServiceName);
        Assert.Equal(1935, reader.ListenedPort);
    }
}
