/*
 * Checks that entities saved through teldavelEntities read back correctly in later contexts. The
 * first test saves a state, two locations, a road and a project in one SaveChanges. It then walks
 * the navigation properties down and back up in a fresh context, renames the project and removes a
 * location, and confirms both in a third context. The second test checks that user ids are filled
 * in by the save.
 */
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
            var state = new AW_State { StateId = Guid.NewGuid(), State = "Johor", CreateDate = DateTime.Today };
            var road = new AW_Road { RoadId = Guid.NewGuid(), Road = "Jalan Tebrau", CreateDate = DateTime.Today };
            // Every key is set here before saving and the child rows point at those keys, so one
            // SaveChanges inserts the whole chain.
            using (var db = new teldavelEntities())
            {
                db.AW_State.Add(state);
                db.AW_Location.Add(new AW_Location { LocationId = Guid.NewGuid(), StateId = state.StateId, Location = "Kulai", CreateDate = DateTime.Today });
                var location = new AW_Location { LocationId = Guid.NewGuid(), StateId = state.StateId, Location = "Skudai", CreateDate = DateTime.Today };
                db.AW_Location.Add(location);
                // Only Skudai gets the road, so Kulai has no child rows and can be removed alone
                // later.
                road.LocationId = location.LocationId;
                db.AW_Road.Add(road);
                db.AW_Project.Add(new AW_Project { ProjectId = Guid.NewGuid(), RoadId = road.RoadId, Project = "Taman Universiti", CreateDate = DateTime.Today });
                db.SaveChanges();
            }
            // A fresh context has nothing tracked, so the reads below come from the saved rows.
            using (var db = new teldavelEntities())
            {
                var read = db.AW_State.Single(s => s.StateId == state.StateId);
                Assert.Equal(new[] { "Kulai", "Skudai" }, read.AW_Location.Select(l => l.Location).OrderBy(l => l));
                var project = read.AW_Location.Single(l => l.Location == "Skudai").AW_Road.Single().AW_Project.Single();
                Assert.Equal("Taman Universiti", project.Project);
                Assert.Equal("Johor", project.AW_Road.AW_Location.AW_State.State);
                project.Project = "Taman Pulai";
                db.AW_Location.Remove(read.AW_Location.Single(l => l.Location == "Kulai"));
                // Two changes are written: the renamed project and the removed Kulai location.
                Assert.Equal(2, db.SaveChanges());
            }
            using (var db = new teldavelEntities())
            {
                Assert.Equal(new[] { "Skudai" }, db.AW_Location.Where(l => l.StateId == state.StateId).Select(l => l.Location));
                Assert.Equal("Taman Pulai", db.AW_Project.Single(p => p.RoadId == road.RoadId).Project);
            }
        }

        [Fact]
        public void AddedUserGetsItsIdentity()
        {
            var first = new Mobile_User { UserId = "u1", Email = "first@user.test", CreateDate = DateTime.Now };
            var second = new Mobile_User { UserId = "u2", Email = "second@user.test", CreateDate = DateTime.Now };
            using (var db = new teldavelEntities())
            {
                db.Mobile_User.Add(first);
                db.Mobile_User.Add(second);
                db.SaveChanges();
            }
            // Id is never set here, so these values come from the save; the two users added
            // together are expected to get consecutive ids.
            Assert.True(first.Id > 0);
            Assert.Equal(first.Id + 1, second.Id);
            using (var db = new teldavelEntities())
                Assert.Equal("second@user.test", db.Mobile_User.Find(second.Id).Email);
        }
    }
}
