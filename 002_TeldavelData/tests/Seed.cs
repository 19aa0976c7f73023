/*
 * Creates, once per test run, one set of related rows the procedure tests read: a state with a
 * live and a deleted location, a road, a project, a property type, an agent, four properties and
 * two pictures. Static field initializers run in order before the static constructor, so each
 * property can point at Road, Project, Type and Agent. The constructor then saves everything in
 * one SaveChanges on first use of Seed. Test parallelization is turned off for the whole assembly.
 */
using System;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace Teldavel.Data.Tests
{
    /// <summary>Rows the tests put in once, under names no other test uses.</summary>
    static class Seed
    {
        /// <summary>
        /// Eight hex digits from a new Guid's N form, different on each run.
        /// </summary>
        public static readonly string Tag = Guid.NewGuid().ToString("N").Substring(0, 8);
        public static readonly AW_State State = new AW_State { StateId = Guid.NewGuid(), State = "State " + Tag, CreateDate = DateTime.Today };
        public static readonly AW_Location Location = new AW_Location { LocationId = Guid.NewGuid(), StateId = State.StateId, Location = "Town " + Tag, CreateDate = DateTime.Today };
        public static readonly AW_Location Deleted = new AW_Location { LocationId = Guid.NewGuid(), StateId = State.StateId, Location = "Gone " + Tag, CreateDate = DateTime.Today, StatusDelete = 1 };
        public static readonly AW_Road Road = new AW_Road { RoadId = Guid.NewGuid(), LocationId = Location.LocationId, Road = "Jalan " + Tag, CreateDate = DateTime.Today };
        public static readonly AW_Project Project = new AW_Project { ProjectId = Guid.NewGuid(), RoadId = Road.RoadId, Project = "Project " + Tag, CreateDate = DateTime.Today };
        public static readonly AW_Staff Agent = new AW_Staff { StaffId = Guid.NewGuid(), Name = "Agent " + Tag, Mobile = "012", Email = Tag + "@agent.test", CreateDate = DateTime.Today };
        public static readonly AW_PropertyType Type = new AW_PropertyType { TypeId = Guid.NewGuid(), Type = "Shophouse", CreateDate = DateTime.Today };
        /// <summary>
        /// The day drives the rest: Cheap, day 1, gets Room 3, BUSF 1000, LASF 1500, BestBuy 1 and
        /// 1 January 2026; only Cheap gets a rent amount.
        /// </summary>
        public static readonly AW_Property Cheap = Property(300000m, 3.10m, 101.60m, 1, rent: 1500m);
        public static readonly AW_Property Dear = Property(500000m, 3.11m, 101.61m, 2);
        public static readonly AW_Property Far = Property(800000m, 4.50m, 103.00m, 3);
        /// <summary>
        /// Shares Cheap's coordinates but is flagged deleted, and the tests expect it left out.
        /// </summary>
        public static readonly AW_Property Removed = Property(400000m, 3.10m, 101.60m, 4, deleted: true);

        /// <summary>
        /// Every property is for sale at its price with Agent as both sale and rent lister; RRYes
        /// is 1 only when a rent is given.
        /// </summary>
        static AW_Property Property(decimal price, decimal lat, decimal lng, int day, decimal? rent = null, bool deleted = false) => new AW_Property
        {
            PropertyId = Guid.NewGuid(), RoadId = Road.RoadId, ProjectId = Project.ProjectId, PropertyTypeId = Type.TypeId, SRYes = 1, SRAmt = price,
            RRYes = (byte)(rent.HasValue ? 1 : 0), RRAmt = rent, SListerId = Agent.StaffId, RListerId = Agent.StaffId, BestBuy = (byte)(day == 1 ? 1 : 0),
            Latitude = lat, Longitude = lng, Room = day + 2, BUSF = 1000 * day, LASF = 1500 * day, CreateDate = new DateTime(2026, 1, day), StatusDelete = (byte)(deleted ? 1 : 0),
        };

        static Seed()
        {
            using (var db = new teldavelEntities())
            {
                db.AW_State.Add(State);
                db.AW_Location.Add(Location);
                db.AW_Location.Add(Deleted);
                db.AW_Road.Add(Road);
                db.AW_Project.Add(Project);
                db.AW_PropertyType.Add(Type);
                db.AW_Staff.Add(Agent);
                db.AW_Property.AddRange(new[] { Cheap, Dear, Far, Removed });
                // A is marked as the thumbnail and B is not; both belong to Cheap.
                foreach (var photo in new[] { "A", "B" })
                    db.AW_Picture.Add(new AW_Picture { PictureId = Guid.NewGuid(), PropertyId = Cheap.PropertyId, PhotoId = photo + Tag, pictureURL = photo + ".jpg", isThumbnail = (byte)(photo == "A" ? 1 : 0), CreateDate = DateTime.Today });
                db.SaveChanges();
            }
        }

        /// <summary>Runs a parameterized statement on the stand-in through the context's connection.</summary>
        public static void Sql(string sql, params object[] values)
        {
            // A fresh context for each statement, disposed straight after it runs.
            using (var db = new teldavelEntities())
                db.Database.ExecuteSqlCommand(sql, values);
        }
    }
}
