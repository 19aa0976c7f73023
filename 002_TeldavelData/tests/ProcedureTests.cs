/*
 * Calls the stored procedures on teldavelEntities against the rows in Seed and rows each test
 * inserts with raw SQL, and checks what comes back. Inserted values carry Seed.Tag, and queries
 * are narrowed by it or by a seeded id, so other rows do not disturb the assertions. Several
 * content tests insert a live row and a StatusDelete 1 row and expect only the live one. Expected
 * rows in the searches follow from the seeded prices, sizes, dates and coordinates.
 */
using System;
using System.Data.Entity.Core.Objects;
using System.Linq;
using Xunit;

namespace Teldavel.Data.Tests
{
    public class ProcedureTests
    {
        /// <summary>
        /// One context shared by every test in the class; since tests run one at a time, it is
        /// never used by two at once.
        /// </summary>
        static readonly teldavelEntities Db = new teldavelEntities();
        /// <summary>
        /// The three live seeded properties in CreateDate order, days 1 to 3; Removed is left out
        /// because it is flagged deleted.
        /// </summary>
        static readonly Guid[] Listed = { Seed.Cheap.PropertyId, Seed.Dear.PropertyId, Seed.Far.PropertyId };

        [Fact]
        public void MobileContent_ReturnsTheLiveRows()
        {
            Guid live = Guid.NewGuid(), gone = Guid.NewGuid();
            // Each table gets one live row under live and one StatusDelete 1 row under gone.
            foreach (var (id, deleted) in new[] { (live, 0), (gone, 1) })
            {
                Seed.Sql("INSERT INTO Mobile_News (NewsId, Title, NewsDateTime, StatusDelete) VALUES (@p0, @p1, @p2, @p3)", id, "News " + Seed.Tag, new DateTime(2026, 5, 1), deleted);
                Seed.Sql("INSERT INTO Mobile_Event (EventId, Name, Venue, StatusDelete) VALUES (@p0, @p1, 'Hall', @p2)", id, "Event " + Seed.Tag, deleted);
                Seed.Sql("INSERT INTO Mobile_NewLaunch (ProjectId, ProjectName, StatusDelete) VALUES (@p0, @p1, @p2)", id, "Launch " + Seed.Tag, deleted);
                Seed.Sql("INSERT INTO Mobile_UsefulInfo (InfoId, Title, StatusDelete) VALUES (@p0, @p1, @p2)", id, "Info " + Seed.Tag, deleted);
                // The settings Name is the id text, so this run's two rows can be told apart from
                // any others.
                Seed.Sql("INSERT INTO Mobile_Settings (SettingsId, Name, Value, StatusDelete) VALUES (@p0, @p1, @p2, @p3)", id, id.ToString(), "on", deleted);
                Seed.Sql("INSERT INTO AW_Gallery (gelleryid, GelleryTitle, StatusDelete) VALUES (@p0, @p1, @p2)", id.ToString(), "Gallery", deleted);
            }
            var news = Db.GetNews().Where(n => n.Title == "News " + Seed.Tag).ToList();
            Assert.Equal(live, news.Single().NewsId);
            Assert.Equal(new DateTime(2026, 5, 1), news.Single().NewsDateTime);
            Assert.Equal("Hall", Db.GetEvent().Single(e => e.Name == "Event " + Seed.Tag).Venue);
            Assert.Equal(live, Db.GetNewLaunch().Single(e => e.ProjectName == "Launch " + Seed.Tag).ProjectId);
            Assert.Equal(0, Db.GetUsefulInfo().Single(e => e.Title == "Info " + Seed.Tag).StatusDelete);
            Assert.Equal("on", Db.GetSettings().Single(s => s.Name == live.ToString()).Value);
            Assert.DoesNotContain(Db.GetSettings(), s => s.Name == gone.ToString());
            // Narrowed to this test's two ids, since the table may hold other rows; only live
            // should remain.
            Assert.Equal(new[] { live.ToString() }, Db.GetGellery().Select(g => g.gelleryid).Where(g => g == live.ToString() || g == gone.ToString()));
        }

        [Fact]
        public void Locations_FollowStateLocationRoadProject()
        {
            Assert.Contains(Db.GetState(), s => s.StateId == Seed.State.StateId && s.State == Seed.State.State);
            // Seed also puts the deleted location Gone in this state, so Single here shows deleted
            // locations are left out.
            Assert.Equal(Seed.Location.LocationId, Db.GetLocation(Seed.State.State).Single().LocationId);
            // The state id goes in as upper-case text, so this expects the procedure to match the
            // id whatever its letter case.
            Assert.Equal(Seed.Location.Location, Db.GetLocationByStateId(Seed.State.StateId.ToString().ToUpper()).Single().Location);
            Assert.Equal(Seed.Road.RoadId, Db.GetRoadName(Seed.Location.LocationId.ToString()).Single().RoadId);
            Assert.Equal(Seed.Road.Road, Db.GetRoadName1(Seed.Location.LocationId.ToString()).Single().Road);
            Assert.Equal(Seed.Project.ProjectId, Db.GetProject(Seed.Road.RoadId.ToString()).Single().ProjectId);
        }

        [Fact]
        public void SaleSearch_FiltersByPriceRangeAndPages_AndQtyCountsTheSameSearch()
        {
            var town = Seed.Location.Location;
            // Only the town filter is set, giving all three live properties in Listed order.
            var all = Db.GetSaleProperty(null, null, null, null, null, null, town, null, null, null, null, null, null).ToList();
            Assert.Equal(Listed, all.Select(p => p.propertyid));
            Assert.Equal(300000m, all[0].SalePrice);
            Assert.Equal(Seed.Agent.Name, all[0].agentname);
            // A.jpg is the picture Seed marks with isThumbnail 1; B.jpg has 0.
            Assert.Equal("A.jpg", all[0].PropertyURL);
            // BUSF is 1000 times the day, and Cheap is day 1; the same day gives BestBuy 1.
            Assert.Equal(1000m, all[0].BuildUp);
            Assert.Equal((byte)1, all[0].BestBuy);

            // 400000 and 600000 bracket only Dear's 500000; Cheap at 300000 and Far at 800000 fall
            // outside.
            var ranged = Db.GetSaleProperty("R", 600000, 400000, null, null, null, town, null, null, null, null, null, Seed.State.StateId.ToString()).ToList();
            Assert.Equal(Seed.Dear.PropertyId, ranged.Single().propertyid);
            Assert.Equal(1, Db.GetSalePropertyQty("R", 600000, 400000, null, null, null, town, null, null, null, Seed.State.StateId.ToString()).Single());
            // With 1 and 1 in the ninth and tenth places, only Dear comes back, the second row of
            // the full list.
            Assert.Equal(new[] { Seed.Dear.PropertyId }, Db.GetSaleProperty(null, null, null, null, null, null, town, null, 1, 1, null, null, null).Select(p => p.propertyid));
            // For comparison, the seeded built-up sizes are 1000, 2000 and 3000 and land sizes
            // 1500, 3000 and 4500; the 2000 here leaves a count of two.
            Assert.Equal(2, Db.GetSalePropertyQty(null, null, null, Seed.Project.Project, 2000, null, town, null, null, null, null).Single());
            // Cheap is the only property seeded with BestBuy 1.
            Assert.Equal(Seed.Cheap.PropertyId, Db.GetSaleProperty(null, null, null, null, null, null, town, 1, null, null, null, null, null).Single().propertyid);
            Assert.Empty(Db.GetSaleProperty("C", null, null, null, null, null, town, null, null, null, null, null, null));
        }

        [Fact]
        public void RentSearch_UsesTheRentAmounts()
        {
            var town = Seed.Location.Location;
            // Cheap is the only property with a rent amount, 1500, which lies between 1000 and
            // 2000.
            var rent = Db.GetRentProperty(null, 2000, 1000, null, null, null, town, null, null, null, null, null).Single();
            Assert.Equal(Seed.Cheap.PropertyId, rent.propertyid);
            Assert.Equal(1500m, rent.RentPrice);
            Assert.Equal(1, Db.GetRentPropertyQTY(null, null, null, null, null, null, town, null, null, null).Single());
            Assert.Empty(Db.GetRentProperty(null, 1000, null, null, null, null, town, null, null, null, null, null));
        }

        [Fact]
        public void NearBy_LeavesOutWhatIsBeyondDistant()
        {
            var town = Seed.Location.Location;
            // The origin is Cheap's own point; Dear is 0.01 degrees off each way, about 1.6 km,
            // and Far about 1.4 degrees, some 220 km, so 10 keeps two and 500 keeps all three.
            var near = Db.GetSalePropertyNearBy(null, null, null, null, null, town, null, null, null, 3.10m, 101.60m, 10);
            Assert.Equal(new[] { Seed.Cheap.PropertyId, Seed.Dear.PropertyId }, near.Select(p => p.propertyid));
            Assert.Equal(3, Db.GetSalePropertyNearBy(null, null, null, null, null, town, null, null, null, 3.10m, 101.60m, 500).Count());
            // Cheap is the only rentable property and sits at the origin, so it alone comes back
            // with a limit of 1.
            Assert.Equal(Seed.Cheap.PropertyId, Db.GetRentPropertyNearBy(null, null, null, 3, null, town, null, null, 3.10m, 101.60m, 1).Single().propertyid);
        }

        [Fact]
        public void Listings_ByBestBuyNewestAndAgent()
        {
            Assert.Contains(Db.GetBestBuyAllSaleProperty(), p => p.propertyid == Seed.Cheap.PropertyId);
            Assert.DoesNotContain(Db.GetBestBuyAllSaleProperty(), p => p.propertyid == Seed.Dear.PropertyId);
            // Newest first: Far, Dear, Cheap by their CreateDate days 3, 2, 1; other rows are
            // filtered out.
            Assert.Equal(Listed.Reverse(), Db.GetAllNewSaleProperty().Select(p => p.propertyid).Where(Listed.Contains));
            Assert.Equal(Seed.Cheap.PropertyId, Db.GetAllNewRentProperty().Single(p => Listed.Contains(p.propertyid)).propertyid);
            Assert.Equal(Listed.Reverse(), Db.GetSalePropertyByAgent(Seed.Agent.Name).Select(p => p.propertyid));
            Assert.Equal("R", Db.GetRentPropertyByAgent(Seed.Agent.Name).Single().SaleType);
            Assert.Equal(Seed.Agent.Email, Db.GetAgents().Single(a => a.staffid == Seed.Agent.StaffId).email);
        }

        [Fact]
        public void PropertyDetail_PicturesAndListing()
        {
            var detail = Db.GetPropertyDetail(Seed.Dear.PropertyId).Single();
            Assert.Equal(500000m, detail.SalePrice);
            Assert.Equal(3.11m, detail.Latitude);
            // Cheap has rent 1500; Dear has none, so the R lookup for it is empty.
            Assert.Equal(1500m, Db.GetPropertyDetailV2(Seed.Cheap.PropertyId, "R").Single().RentPrice);
            Assert.Empty(Db.GetPropertyDetailV2(Seed.Dear.PropertyId, "R"));
            var byId = Db.GetPropertyById(Seed.Dear.PropertyId).Single();
            Assert.Equal(Seed.State.StateId, byId.StateId);
            // Room is the day plus 2, and Dear is day 2.
            Assert.Equal(4, byId.Room);
            Assert.Empty(Db.GetPropertyById(Seed.Removed.PropertyId));

            // Seed stores PhotoId as the letter plus Tag, while pictureURL is just the letter with
            // .jpg.
            var photo = "B" + Seed.Tag;
            Assert.Equal(new[] { "A.jpg", "B.jpg" }, Db.GetPictureByID(Seed.Cheap.PropertyId.ToString()).Select(p => p.pictureURL));
            Assert.Equal(1, Db.DeletePictureByPhotoId(photo));
            Assert.Equal(new[] { "A.jpg" }, Db.GetPictureByID(Seed.Cheap.PropertyId.ToString()).Select(p => p.pictureURL));

            var listing = Db.SaveListing(Seed.Dear.PropertyId.ToString(), 1, null, null, Seed.Road.RoadId.ToString(), null).Single();
            // SaveListing returns one row whose Value holds a Guid, expected to be non-empty.
            Assert.NotEqual(Guid.Empty, listing.Value);
        }

        [Fact]
        public void RecentTransactions_NewestFirstFilteredAndCut()
        {
            var daerah = "Daerah " + Seed.Tag;
            // Three sale rows on 1 to 3 June 2025 priced 100000 times the day; day 3 is a Condo,
            // the others Terrace.
            for (var day = 1; day <= 3; day++)
                Seed.Sql("INSERT INTO AW_Transaction (TransactionId, ListType, PropertyType, Daerah, Address, Price, TransactionDate, Bedroom, StatusDelete) VALUES (@p0, 'S', @p1, @p2, @p3, @p4, @p5, 3, 0)",
                    Guid.NewGuid(), day == 3 ? "Condo" : "Terrace", daerah, "No " + day + " Jalan Mawar", 100000m * day, new DateTime(2025, 6, day));
            Seed.Sql("INSERT INTO AW_Transaction (TransactionId, ListType, PropertyType, Daerah, Address, Price, TransactionDate, Bedroom, StatusDelete) VALUES (@p0, 'R', 'Condo', @p1, 'Jalan Rent', 1200, @p2, 2, 0)", Guid.NewGuid(), daerah, new DateTime(2025, 6, 1));

            // The fourth argument 2 cuts the list; newest first gives day 3 at 300000, then day 2
            // at 200000.
            var recent = Db.GetRecentSaleProperty(null, null, daerah, 2, null).ToList();
            Assert.Equal(new decimal?[] { 300000m, 200000m }, recent.Select(r => r.Price));
            Assert.Equal(new DateTime(2025, 6, 3), recent[0].TransactionDate);
            Assert.Equal(3m, recent[0].Bedroom);
            // No 1 matches only the first address, so the text is matched as part of Address.
            Assert.Equal("No 1 Jalan Mawar", Db.GetRecentSalePropertyTELDAVEL("No 1", null, daerah, 10, null).Single().Address);
            Assert.Equal(2, Db.GetRecentSalePropertyTeldavel1(null, "Terrace", daerah, 10, null).Count());
            Assert.Equal(1200m, Db.GetRecentRentProperty(null, null, daerah, 10, null).Single().Price);
            Assert.Equal(2, Db.GetRecentRentPropertyTELDAVEL(null, "Condo", daerah, null, null).Single().Bedroom);
            Assert.Single(Db.GetRecentRentPropertyTeldavel1("Rent", null, daerah, 5, null));
            Assert.Single(Db.GetRecentSalePropertyDaerah(), d => d == daerah);
        }

        [Fact]
        public void Users_CreateOnceThenVerify()
        {
            var email = Seed.Tag + "@user.test";
            // Output parameters: each call leaves its result type and message in these, and the
            // test reuses them across calls.
            var type = new ObjectParameter("resultType", typeof(int));
            var message = new ObjectParameter("resultMessage", typeof(string));
            Assert.Equal("1", Db.CreateUser(email, "019", "Siti " + Seed.Tag, "secret", type, message).Single().C_ResultType);
            Assert.Equal(1, type.Value);
            // The same email in upper case counts as taken: result 0, and the message output
            // equals the row's message.
            var again = Db.CreateUser(email.ToUpper(), "019", "Other", "x", type, message).Single();
            Assert.Equal("0", again.C_ResultType);
            Assert.Equal(0, type.Value);
            Assert.Equal(again.C_ResultMessage, message.Value);

            Assert.Equal("1", Db.VerifyUser(email, "secret", type, message).Single().C_ResultType);
            Assert.Equal("0", Db.VerifyUser(email, "wrong", type, message).Single().C_ResultType);
            Assert.Equal(0, type.Value);
            // Passes with the stored password in the second of the two places; both wrong gives 0.
            Assert.Equal("1", Db.VerifyUserWeb(email, "wrong", "secret", type, message).Single().C_ResultType);
            Assert.Equal("0", Db.VerifyUserWeb(email, "wrong", "wrong", type, message).Single().C_ResultType);
            var user = Db.GetUserByNameEmail("Siti " + Seed.Tag, email).Single();
            Assert.Equal("019", user.Handphone);
            Assert.True(user.Id > 0);
        }

        [Fact]
        public void Submissions_AreStored()
        {
            var retID = new ObjectParameter("retID", typeof(Guid));
            // retID is filled with the new submission's Guid, which the returned string also
            // holds.
            var id = Db.UserSubmitListing("Ah Kow", "012", "k@test", null, "350000", "Jalan 1", null, "Sale", "u1", "p1", null, null, null, null, retID).Single();
            Assert.Equal(retID.Value, Guid.Parse(id));
            Assert.Equal(1, Db.Database.SqlQuery<int>("SELECT COUNT(*) FROM AW_SubmitListing WHERE SubmissionId = @p0", retID.Value).Single());
            var request = Db.UserWantBuyRent("Mei", "013", "m@test", null, "Cheras", "Condo", "Buy", 450000.50m, "Own", null).Single();
            Assert.Equal(450000.50m, Db.Database.SqlQuery<decimal>("SELECT Price FROM AW_WantBuyRent WHERE RequestId = @p0", request).Single());

            // One live and one deleted position; only the live Clerk should be listed.
            Seed.Sql("INSERT INTO AW_JobPosition (Position, StatusDelete) VALUES (@p0, 0), (@p1, 1)", "Clerk " + Seed.Tag, "Driver " + Seed.Tag);
            Assert.Equal(new[] { "Clerk " + Seed.Tag }, Db.GetJobPositions().Where(p => p.EndsWith(Seed.Tag)));
            Assert.Equal(1, Db.InsertJobCandidate("Ali " + Seed.Tag, "011", "M", "900101", "Ipoh", "Clerk"));
            Assert.Equal("Ipoh", Db.Database.SqlQuery<string>("SELECT HomeAddress FROM AW_JobCandidate WHERE Name = @p0", "Ali " + Seed.Tag).Single());
        }

        [Fact]
        public void AuctionAndDirectory_ReturnTheLiveRows()
        {
            foreach (var deleted in new[] { 0, 1 })
            {
                // Address and ProjectName start with the deleted flag, 0 or 1, then the Tag, so
                // the live row reads 0 followed by Tag.
                Seed.Sql("INSERT INTO AW_Auction (LelongId, Address, Price, LandArea, AuctionDate, StatusDelete) VALUES (@p0, @p1, 250000.5, 1200.5, @p2, @p3)", Guid.NewGuid(), deleted + Seed.Tag, new DateTime(2026, 8, 1), deleted);
                Seed.Sql("INSERT INTO AW_PropertyDirectory (ProjectId, ProjectName, StatusDelete) VALUES (@p0, @p1, @p2)", Guid.NewGuid(), deleted + Seed.Tag, deleted);
            }
            var auction = Db.GetAuction().Single(a => a.Address.EndsWith(Seed.Tag));
            Assert.Equal(250000.5m, auction.Price);
            Assert.Equal(1200.5, auction.LandArea);
            Assert.Equal("0" + Seed.Tag, Db.GetPropertyDirectory().Single(d => d.ProjectName.EndsWith(Seed.Tag)).ProjectName);
        }
    }
}
