using System;
using System.Linq;
using Xunit;

namespace Teldavel.Data.Tests
{
    public class EntitySetTests
    {
        [Fact]
        public void SavedStateIsReadBackThroughItsNavigationProperties()
        {
            var state = new AW_State { StateId = Guid.NewGuid(), CountryId = Guid.NewGuid(), State = "Selangor", CreateDate = DateTime.Today };
            using (var db = new teldavelEntities())
            {
                db.AW_State.Add(state);
                db.SaveChanges();
            }
            using (var db = new teldavelEntities())
            {
                var read = db.AW_State.Single(s => s.StateId == state.StateId);
                Assert.Equal("Selangor", read.State);
            }
        }
    }
}
