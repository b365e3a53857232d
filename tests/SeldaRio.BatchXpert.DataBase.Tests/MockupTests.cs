using SeldaRio.BatchXpert.DataBase.Tools;
using Xunit;

namespace SeldaRio.BatchXpert.DataBase.Tests
{
    public class MockupTests
    {
        [Fact]
        public void DatabaseMockupProvider_BuildsABatchWithoutDatabase()
        {
            var batch = DatabaseMockupProvider.GetBatchReportMockup();

            var unit = Assert.Single(batch.Units);
            Assert.Equal("Fake Unit Name", unit.Name);
            var evt = Assert.Single(unit.Events);
            Assert.Equal("Fake Phase", evt.PhaseName);
            Assert.Equal("Fake Parameter", Assert.Single(evt.Parameters).Name);
            Assert.Equal(1234, batch.BatchNo);
        }
    }
}
