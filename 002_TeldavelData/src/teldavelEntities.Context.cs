/*
 * Gives the application an Entity Framework 6 view of its database: a DbContext with table-backed
 * DbSet properties for LINQ queries and saves, plus thin wrappers over the model's function
 * imports. Every wrapper takes the same path. It turns each C# argument into a named
 * ObjectParameter, sending a null argument as a typed null, and passes them to
 * ObjectContext.ExecuteFunction, which runs the call on the context's connection at once. Results
 * come back as a streamed ObjectResult that can be read once, or as an int when no result type is
 * mapped. A few wrappers also take caller-built ObjectParameter objects whose output values are
 * filled in only after the result has been read to its end.
 */
namespace Teldavel.Data
{
    using System;
    using System.Data.Entity;
    using System.Data.Entity.Infrastructure;
    using System.Data.Entity.Core.Objects;
    
    /// <summary>
    /// Apart from what the base DbContext tracks, the class holds no state of its own, so one
    /// instance can serve any mix of DbSet queries and function calls. As a DbContext it is
    /// disposable, and the caller that creates it owns it and should dispose it when done. All
    /// members are virtual, so a test double or subclass can replace single queries or function
    /// calls without a database.
    /// </summary>
    public class teldavelEntities : DbContext
    {
        /// <summary>
        /// The "name=" form makes Entity Framework look up a connection string called
        /// teldavelEntities in the application configuration. If none is found it throws instead of
        /// falling back to a convention-built database. Because of the override below, that entry
        /// must carry the model's mapping metadata and not only a plain database connection.
        /// </summary>
        public teldavelEntities()
            : base("name=teldavelEntities")
        {
        }
    
        /// <summary>
        /// Entity Framework calls this only when it has to build the model by Code First
        /// conventions. That happens when the connection string carries no mapping metadata.
        /// </summary>
        protected override void OnModelCreating(DbModelBuilder modelBuilder)
        {
            // Throwing here stops a mis-set connection string from silently producing a
            // convention-built model that may not match the real tables. The first use of the
            // context fails loudly instead. Removing this line would let such a context start and
            // then fail later, or read the wrong columns.
            throw new UnintentionalCodeFirstException();
        }
    
        /// <summary>
        /// Each DbSet is an entity set from the mapped model. LINQ over it is translated to SQL
        /// when enumerated, and Add or Remove on it is written back only when SaveChanges runs on
        /// the same context. Virtual setters let a test assign in-memory sets. These sets and the
        /// function wrappers below share one context and connection, so entities loaded here and
        /// rows changed by a function call are not synchronized automatically.
        /// </summary>
        public virtual DbSet<AW_Picture> AW_Picture { get; set; }
        public virtual DbSet<AW_Staff> AW_Staff { get; set; }
        public virtual DbSet<Mobile_News> Mobile_News { get; set; }
        public virtual DbSet<AW_Property> AW_Property { get; set; }
        public virtual DbSet<AW_PropertyType> AW_PropertyType { get; set; }
        public virtual DbSet<AW_Location> AW_Location { get; set; }
        public virtual DbSet<AW_Project> AW_Project { get; set; }
        public virtual DbSet<AW_Road> AW_Road { get; set; }
        public virtual DbSet<AW_State> AW_State { get; set; }
        public virtual DbSet<Mobile_Event> Mobile_Event { get; set; }
        public virtual DbSet<Mobile_UsefulInfo> Mobile_UsefulInfo { get; set; }
        public virtual DbSet<Mobile_User> Mobile_User { get; set; }
        public virtual DbSet<Mobile_NewLaunch> Mobile_NewLaunch { get; set; }
        public virtual DbSet<Mobile_Settings> Mobile_Settings { get; set; }
    
        /// <summary>
        /// Takes no arguments, so it skips the parameter-building step and calls the GetNews import
        /// directly. The returned ObjectResult reads from an open data reader. It can be enumerated
        /// only once, and a second pass throws. Materialize it, for example with ToList, before
        /// issuing another command on this context, unless the connection allows multiple active
        /// result sets.
        /// </summary>
        public virtual ObjectResult<GetNews_Result> GetNews()
        {
            return ((IObjectContextAdapter)this).ObjectContext.ExecuteFunction<GetNews_Result>("GetNews");
        }
    
        /// <summary>
        /// Passes one string filter to the GetLocation import under the parameter name State, which
        /// must match the import's declared parameter.
        /// </summary>
        public virtual ObjectResult<GetLocation_Result> GetLocation(string state)
        {
            // A null argument cannot supply its own type, so the second constructor gives
            // typeof(string) and no value, and EF sends a typed database null. For example,
            // GetLocation(null) sends State as a null string, and GetLocation("A") sends "A".
            // Whether a null State means "no filter" is decided inside the database function, not
            // here.
            var stateParameter = state != null ?
                new ObjectParameter("State", state) :
                new ObjectParameter("State", typeof(string));
    
            return ((IObjectContextAdapter)this).ObjectContext.ExecuteFunction<GetLocation_Result>("GetLocation", stateParameter);
        }
    
        /// <summary>
        /// Though roadId reads like a key, it is declared and sent as a string. Any number or Guid
        /// must be formatted by the caller, and the database side has to accept that text form.
        /// </summary>
        public virtual ObjectResult<GetProject_Result> GetProject(string roadId)
        {
            var roadIdParameter = roadId != null ?
                new ObjectParameter("RoadId", roadId) :
                new ObjectParameter("RoadId", typeof(string));
    
            return ((IObjectContextAdapter)this).ObjectContext.ExecuteFunction<GetProject_Result>("GetProject", roadIdParameter);
        }
    
        /// <summary>
        /// Forwards six location and listing arguments to the SaveListing import and returns its
        /// result as a sequence of nullable Guids. A caller wanting one value reads the first
        /// element and must handle an empty result as well as a null element. The first argument
        /// and its parameter name are spelled popertyId and PopertyId, and the parameter name must
        /// stay exactly as the import declares it.
        /// </summary>
        public virtual ObjectResult<Nullable<System.Guid>> SaveListing(string popertyId, Nullable<int> listTypeId, string stateId, string locationId, string roadId, string projectId)
        {
            var popertyIdParameter = popertyId != null ?
                new ObjectParameter("PopertyId", popertyId) :
                new ObjectParameter("PopertyId", typeof(string));
    
            // For a missing nullable int the parameter is typed int, not int?, because
            // ObjectParameter takes the underlying CLR type and marks null by the absence of a
            // value. With listTypeId 3 the import receives ListTypeId = 3. With null it receives a
            // null int.
            var listTypeIdParameter = listTypeId.HasValue ?
                new ObjectParameter("ListTypeId", listTypeId) :
                new ObjectParameter("ListTypeId", typeof(int));
    
            var stateIdParameter = stateId != null ?
                new ObjectParameter("StateId", stateId) :
                new ObjectParameter("StateId", typeof(string));
    
            var locationIdParameter = locationId != null ?
                new ObjectParameter("LocationId", locationId) :
                new ObjectParameter("LocationId", typeof(string));
    
            var roadIdParameter = roadId != null ?
                new ObjectParameter("RoadId", roadId) :
                new ObjectParameter("RoadId", typeof(string));
    
            var projectIdParameter = projectId != null ?
                new ObjectParameter("ProjectId", projectId) :
                new ObjectParameter("ProjectId", typeof(string));
    
            // Parameters are passed in signature order, but each carries its own name. A mismatch
            // between these names and the import's names fails at run time rather than at compile
            // time.
            return ((IObjectContextAdapter)this).ObjectContext.ExecuteFunction<Nullable<System.Guid>>("SaveListing", popertyIdParameter, listTypeIdParameter, stateIdParameter, locationIdParameter, roadIdParameter, projectIdParameter);
        }
    
        /// <summary>
        /// A parameterless call to GetState. The command runs when this method is called, not when
        /// the result is enumerated. A failing function therefore throws here, inside the caller's
        /// try block.
        /// </summary>
        public virtual ObjectResult<GetState_Result> GetState()
        {
            return ((IObjectContextAdapter)this).ObjectContext.ExecuteFunction<GetState_Result>("GetState");
        }
    
        /// <summary>
        /// Sends locationId as the LocationId string parameter. GetRoadName1 further down takes the
        /// same argument but calls a different import with its own result type, so changing one
        /// does not change the other.
        /// </summary>
        public virtual ObjectResult<GetRoadName_Result> GetRoadName(string locationId)
        {
            var locationIdParameter = locationId != null ?
                new ObjectParameter("LocationId", locationId) :
                new ObjectParameter("LocationId", typeof(string));
    
            return ((IObjectContextAdapter)this).ObjectContext.ExecuteFunction<GetRoadName_Result>("GetRoadName", locationIdParameter);
        }
    
        /// <summary>
        /// The argument is named iD and sent as the string parameter ID. A caller holding a numeric
        /// or Guid identifier must convert it to the text form the GetPictureByID function expects.
        /// </summary>
        public virtual ObjectResult<GetPictureByID_Result> GetPictureByID(string iD)
        {
            var iDParameter = iD != null ?
                new ObjectParameter("ID", iD) :
                new ObjectParameter("ID", typeof(string));
    
            return ((IObjectContextAdapter)this).ObjectContext.ExecuteFunction<GetPictureByID_Result>("GetPictureByID", iDParameter);
        }
    
        /// <summary>
        /// A parameterless call to the GetEvent import. Each call runs the function again, and
        /// nothing is cached between calls on the same context.
        /// </summary>
        public virtual ObjectResult<GetEvent_Result> GetEvent()
        {
            return ((IObjectContextAdapter)this).ObjectContext.ExecuteFunction<GetEvent_Result>("GetEvent");
        }
    
        /// <summary>
        /// A parameterless call to the GetNewLaunch import. As with the other readers, the
        /// ObjectResult must be fully read or disposed before the connection is free for the next
        /// command.
        /// </summary>
        public virtual ObjectResult<GetNewLaunch_Result> GetNewLaunch()
        {
            return ((IObjectContextAdapter)this).ObjectContext.ExecuteFunction<GetNewLaunch_Result>("GetNewLaunch");
        }
    
        /// <summary>
        /// A parameterless call to the GetUsefulInfo import. It returns rows of
        /// GetUsefulInfo_Result, read once, in whatever order the function produces.
        /// </summary>
        public virtual ObjectResult<GetUsefulInfo_Result> GetUsefulInfo()
        {
            return ((IObjectContextAdapter)this).ObjectContext.ExecuteFunction<GetUsefulInfo_Result>("GetUsefulInfo");
        }
    
        /// <summary>
        /// Builds the four input parameters itself, while resultType and resultMessage arrive as
        /// ObjectParameter objects the caller has already constructed. The caller must name them to
        /// match the import's output parameters and give them a type. Their Value properties are
        /// set only after the returned ObjectResult has been enumerated to the end or disposed.
        /// Reading them straight after this call yields no value yet.
        /// </summary>
        public virtual ObjectResult<CreateUser_Result> CreateUser(string email, string handphone, string name, string password, ObjectParameter resultType, ObjectParameter resultMessage)
        {
            var emailParameter = email != null ?
                new ObjectParameter("Email", email) :
                new ObjectParameter("Email", typeof(string));
    
            var handphoneParameter = handphone != null ?
                new ObjectParameter("Handphone", handphone) :
                new ObjectParameter("Handphone", typeof(string));
    
            var nameParameter = name != null ?
                new ObjectParameter("Name", name) :
                new ObjectParameter("Name", typeof(string));
    
            var passwordParameter = password != null ?
                new ObjectParameter("Password", password) :
                new ObjectParameter("Password", typeof(string));
    
            // The caller's two output parameters are appended after the four inputs as the same
            // objects. This is how the caller later sees the values the database wrote into them,
            // and why they cannot be created inside this method.
            return ((IObjectContextAdapter)this).ObjectContext.ExecuteFunction<CreateUser_Result>("CreateUser", emailParameter, handphoneParameter, nameParameter, passwordParameter, resultType, resultMessage);
        }
    
        /// <summary>
        /// Sends thirteen search arguments to GetSaleProperty. Every unset nullable number or null
        /// string becomes a typed database null, so which filters apply is decided by the function.
        /// For example, priceMin 100000, priceMax null, offset 20 and next 10 send PriceMin =
        /// 100000, PriceMax = null long, offset = 20 and next = 10. GetSalePropertyQty takes the
        /// same filters without offset and next.
        /// </summary>
        public virtual ObjectResult<GetSaleProperty_Result> GetSaleProperty(string saleType, Nullable<long> priceMax, Nullable<long> priceMin, string project, Nullable<int> floorSize, Nullable<int> landSize, string location, Nullable<int> bestBuy, Nullable<int> offset, Nullable<int> next, Nullable<int> floorSizeMin, Nullable<int> landSizeMin, string stateId)
        {
            var saleTypeParameter = saleType != null ?
                new ObjectParameter("SaleType", saleType) :
                new ObjectParameter("SaleType", typeof(string));
    
            // Price bounds are long, while the size arguments further down are int, so each
            // parameter keeps the CLR type of its argument, for both values and nulls. Changing an
            // argument's type here changes the database type sent to the function.
            var priceMaxParameter = priceMax.HasValue ?
                new ObjectParameter("PriceMax", priceMax) :
                new ObjectParameter("PriceMax", typeof(long));
    
            var priceMinParameter = priceMin.HasValue ?
                new ObjectParameter("PriceMin", priceMin) :
                new ObjectParameter("PriceMin", typeof(long));
    
            var projectParameter = project != null ?
                new ObjectParameter("Project", project) :
                new ObjectParameter("Project", typeof(string));
    
            var floorSizeParameter = floorSize.HasValue ?
                new ObjectParameter("FloorSize", floorSize) :
                new ObjectParameter("FloorSize", typeof(int));
    
            var landSizeParameter = landSize.HasValue ?
                new ObjectParameter("LandSize", landSize) :
                new ObjectParameter("LandSize", typeof(int));
    
            var locationParameter = location != null ?
                new ObjectParameter("Location", location) :
                new ObjectParameter("Location", typeof(string));
    
            var bestBuyParameter = bestBuy.HasValue ?
                new ObjectParameter("BestBuy", bestBuy) :
                new ObjectParameter("BestBuy", typeof(int));
    
            // offset and next are the only lower-case parameter names in this call and must stay
            // that way to match the import. No check is made that offset is non-negative or that
            // next is positive; the values go through unchanged.
            var offsetParameter = offset.HasValue ?
                new ObjectParameter("offset", offset) :
                new ObjectParameter("offset", typeof(int));
    
            var nextParameter = next.HasValue ?
                new ObjectParameter("next", next) :
                new ObjectParameter("next", typeof(int));
    
            var floorSizeMinParameter = floorSizeMin.HasValue ?
                new ObjectParameter("FloorSizeMin", floorSizeMin) :
                new ObjectParameter("FloorSizeMin", typeof(int));
    
            var landSizeMinParameter = landSizeMin.HasValue ?
                new ObjectParameter("LandSizeMin", landSizeMin) :
                new ObjectParameter("LandSizeMin", typeof(int));
    
            var stateIdParameter = stateId != null ?
                new ObjectParameter("StateId", stateId) :
                new ObjectParameter("StateId", typeof(string));
    
            // Thirteen parameters are passed in signature order. Adding a search argument needs a
            // matching parameter in the import, or the call fails at run time.
            return ((IObjectContextAdapter)this).ObjectContext.ExecuteFunction<GetSaleProperty_Result>("GetSaleProperty", saleTypeParameter, priceMaxParameter, priceMinParameter, projectParameter, floorSizeParameter, landSizeParameter, locationParameter, bestBuyParameter, offsetParameter, nextParameter, floorSizeMinParameter, landSizeMinParameter, stateIdParameter);
        }
    
        /// <summary>
        /// A parameterless call to the GetAuction import, returning rows of GetAuction_Result.
        /// </summary>
        public virtual ObjectResult<GetAuction_Result> GetAuction()
        {
            return ((IObjectContextAdapter)this).ObjectContext.ExecuteFunction<GetAuction_Result>("GetAuction");
        }
    
        /// <summary>
        /// Calls a separate import from GetLocation, and its parameter is named StateId rather than
        /// State. The two methods cannot be swapped just by renaming the argument.
        /// </summary>
        public virtual ObjectResult<GetLocationByStateId_Result> GetLocationByStateId(string stateId)
        {
            var stateIdParameter = stateId != null ?
                new ObjectParameter("StateId", stateId) :
                new ObjectParameter("StateId", typeof(string));
    
            return ((IObjectContextAdapter)this).ObjectContext.ExecuteFunction<GetLocationByStateId_Result>("GetLocationByStateId", stateIdParameter);
        }
    
        /// <summary>
        /// The first of five recent-listing wrappers with the same five arguments: address keyword,
        /// property type, Daerah, a limit and a user id. Each wrapper calls its own import and
        /// returns its own result type. Limit is an int and UserID a long; either may be null,
        /// which is sent as a typed null.
        /// </summary>
        public virtual ObjectResult<GetRecentRentProperty_Result> GetRecentRentProperty(string addressKeyword, string propertyType, string daerah, Nullable<int> limit, Nullable<long> userID)
        {
            var addressKeywordParameter = addressKeyword != null ?
                new ObjectParameter("AddressKeyword", addressKeyword) :
                new ObjectParameter("AddressKeyword", typeof(string));
    
            var propertyTypeParameter = propertyType != null ?
                new ObjectParameter("PropertyType", propertyType) :
                new ObjectParameter("PropertyType", typeof(string));
    
            var daerahParameter = daerah != null ?
                new ObjectParameter("Daerah", daerah) :
                new ObjectParameter("Daerah", typeof(string));
    
            var limitParameter = limit.HasValue ?
                new ObjectParameter("Limit", limit) :
                new ObjectParameter("Limit", typeof(int));
    
            var userIDParameter = userID.HasValue ?
                new ObjectParameter("UserID", userID) :
                new ObjectParameter("UserID", typeof(long));
    
            return ((IObjectContextAdapter)this).ObjectContext.ExecuteFunction<GetRecentRentProperty_Result>("GetRecentRentProperty", addressKeywordParameter, propertyTypeParameter, daerahParameter, limitParameter, userIDParameter);
        }
    
        /// <summary>
        /// Same arguments and parameter names as GetRecentRentProperty. Only the import name and
        /// the result type differ, so the two can return different columns for the same inputs.
        /// </summary>
        public virtual ObjectResult<GetRecentRentPropertyTELDAVEL_Result> GetRecentRentPropertyTELDAVEL(string addressKeyword, string propertyType, string daerah, Nullable<int> limit, Nullable<long> userID)
        {
            var addressKeywordParameter = addressKeyword != null ?
                new ObjectParameter("AddressKeyword", addressKeyword) :
                new ObjectParameter("AddressKeyword", typeof(string));
    
            var propertyTypeParameter = propertyType != null ?
                new ObjectParameter("PropertyType", propertyType) :
                new ObjectParameter("PropertyType", typeof(string));
    
            var daerahParameter = daerah != null ?
                new ObjectParameter("Daerah", daerah) :
                new ObjectParameter("Daerah", typeof(string));
    
            var limitParameter = limit.HasValue ?
                new ObjectParameter("Limit", limit) :
                new ObjectParameter("Limit", typeof(int));
    
            var userIDParameter = userID.HasValue ?
                new ObjectParameter("UserID", userID) :
                new ObjectParameter("UserID", typeof(long));
    
            return ((IObjectContextAdapter)this).ObjectContext.ExecuteFunction<GetRecentRentPropertyTELDAVEL_Result>("GetRecentRentPropertyTELDAVEL", addressKeywordParameter, propertyTypeParameter, daerahParameter, limitParameter, userIDParameter);
        }
    
        /// <summary>
        /// The sale-side counterpart of GetRecentRentProperty, with an identical parameter list.
        /// For example, limit 5 and userID null send Limit = 5 and UserID = null long.
        /// </summary>
        public virtual ObjectResult<GetRecentSaleProperty_Result> GetRecentSaleProperty(string addressKeyword, string propertyType, string daerah, Nullable<int> limit, Nullable<long> userID)
        {
            var addressKeywordParameter = addressKeyword != null ?
                new ObjectParameter("AddressKeyword", addressKeyword) :
                new ObjectParameter("AddressKeyword", typeof(string));
    
            var propertyTypeParameter = propertyType != null ?
                new ObjectParameter("PropertyType", propertyType) :
                new ObjectParameter("PropertyType", typeof(string));
    
            var daerahParameter = daerah != null ?
                new ObjectParameter("Daerah", daerah) :
                new ObjectParameter("Daerah", typeof(string));
    
            var limitParameter = limit.HasValue ?
                new ObjectParameter("Limit", limit) :
                new ObjectParameter("Limit", typeof(int));
    
            var userIDParameter = userID.HasValue ?
                new ObjectParameter("UserID", userID) :
                new ObjectParameter("UserID", typeof(long));
    
            return ((IObjectContextAdapter)this).ObjectContext.ExecuteFunction<GetRecentSaleProperty_Result>("GetRecentSaleProperty", addressKeywordParameter, propertyTypeParameter, daerahParameter, limitParameter, userIDParameter);
        }
    
        /// <summary>
        /// Maps its result to plain strings rather than a row type, so the function's single result
        /// column is read as one string per row. Any element may be null.
        /// </summary>
        public virtual ObjectResult<string> GetRecentSalePropertyDaerah()
        {
            return ((IObjectContextAdapter)this).ObjectContext.ExecuteFunction<string>("GetRecentSalePropertyDaerah");
        }
    
        /// <summary>
        /// Same five arguments as the other recent-listing wrappers. It targets the
        /// GetRecentSalePropertyTELDAVEL import and returns its own row type.
        /// </summary>
        public virtual ObjectResult<GetRecentSalePropertyTELDAVEL_Result> GetRecentSalePropertyTELDAVEL(string addressKeyword, string propertyType, string daerah, Nullable<int> limit, Nullable<long> userID)
        {
            var addressKeywordParameter = addressKeyword != null ?
                new ObjectParameter("AddressKeyword", addressKeyword) :
                new ObjectParameter("AddressKeyword", typeof(string));
    
            var propertyTypeParameter = propertyType != null ?
                new ObjectParameter("PropertyType", propertyType) :
                new ObjectParameter("PropertyType", typeof(string));
    
            var daerahParameter = daerah != null ?
                new ObjectParameter("Daerah", daerah) :
                new ObjectParameter("Daerah", typeof(string));
    
            var limitParameter = limit.HasValue ?
                new ObjectParameter("Limit", limit) :
                new ObjectParameter("Limit", typeof(int));
    
            var userIDParameter = userID.HasValue ?
                new ObjectParameter("UserID", userID) :
                new ObjectParameter("UserID", typeof(long));
    
            return ((IObjectContextAdapter)this).ObjectContext.ExecuteFunction<GetRecentSalePropertyTELDAVEL_Result>("GetRecentSalePropertyTELDAVEL", addressKeywordParameter, propertyTypeParameter, daerahParameter, limitParameter, userIDParameter);
        }
    
        /// <summary>
        /// The only lookup here keyed by a Guid. A null propertyId is typed with System.Guid, so
        /// the function receives a null uniqueidentifier-style value rather than a string.
        /// </summary>
        public virtual ObjectResult<GetPropertyById_Result> GetPropertyById(Nullable<System.Guid> propertyId)
        {
            var propertyIdParameter = propertyId.HasValue ?
                new ObjectParameter("PropertyId", propertyId) :
                new ObjectParameter("PropertyId", typeof(System.Guid));
    
            return ((IObjectContextAdapter)this).ObjectContext.ExecuteFunction<GetPropertyById_Result>("GetPropertyById", propertyIdParameter);
        }
    
        /// <summary>
        /// Takes the same LocationId string as GetRoadName but calls the GetRoadName1 import and
        /// maps to GetRoadName1_Result. Callers choose between them by the shape of row they need.
        /// </summary>
        public virtual ObjectResult<GetRoadName1_Result> GetRoadName1(string locationId)
        {
            var locationIdParameter = locationId != null ?
                new ObjectParameter("LocationId", locationId) :
                new ObjectParameter("LocationId", typeof(string));
    
            return ((IObjectContextAdapter)this).ObjectContext.ExecuteFunction<GetRoadName1_Result>("GetRoadName1", locationIdParameter);
        }
    
        /// <summary>
        /// Combines sale filters with a position: lat and lng as decimals and distant as an int.
        /// All three are passed through unchanged, and any distance calculation happens in the
        /// function. For example, lat 3.1, lng 101.6 and distant 5 send Lat = 3.1, Lng = 101.6 and
        /// Distant = 5. A null in any of them sends a typed null instead.
        /// </summary>
        public virtual ObjectResult<GetSalePropertyNearBy_Result> GetSalePropertyNearBy(string saleType, Nullable<long> priceMax, Nullable<long> priceMin, Nullable<int> bedroom, Nullable<int> floorSize, string location, Nullable<int> bestBuy, Nullable<int> offset, Nullable<int> next, Nullable<decimal> lat, Nullable<decimal> lng, Nullable<int> distant)
        {
            var saleTypeParameter = saleType != null ?
                new ObjectParameter("SaleType", saleType) :
                new ObjectParameter("SaleType", typeof(string));
    
            var priceMaxParameter = priceMax.HasValue ?
                new ObjectParameter("PriceMax", priceMax) :
                new ObjectParameter("PriceMax", typeof(long));
    
            var priceMinParameter = priceMin.HasValue ?
                new ObjectParameter("PriceMin", priceMin) :
                new ObjectParameter("PriceMin", typeof(long));
    
            var bedroomParameter = bedroom.HasValue ?
                new ObjectParameter("Bedroom", bedroom) :
                new ObjectParameter("Bedroom", typeof(int));
    
            var floorSizeParameter = floorSize.HasValue ?
                new ObjectParameter("FloorSize", floorSize) :
                new ObjectParameter("FloorSize", typeof(int));
    
            var locationParameter = location != null ?
                new ObjectParameter("Location", location) :
                new ObjectParameter("Location", typeof(string));
    
            var bestBuyParameter = bestBuy.HasValue ?
                new ObjectParameter("BestBuy", bestBuy) :
                new ObjectParameter("BestBuy", typeof(int));
    
            var offsetParameter = offset.HasValue ?
                new ObjectParameter("offset", offset) :
                new ObjectParameter("offset", typeof(int));
    
            var nextParameter = next.HasValue ?
                new ObjectParameter("next", next) :
                new ObjectParameter("next", typeof(int));
    
            // Coordinates are decimal, not double, so values keep their exact decimal digits on
            // the way to the function.
            var latParameter = lat.HasValue ?
                new ObjectParameter("Lat", lat) :
                new ObjectParameter("Lat", typeof(decimal));
    
            var lngParameter = lng.HasValue ?
                new ObjectParameter("Lng", lng) :
                new ObjectParameter("Lng", typeof(decimal));
    
            var distantParameter = distant.HasValue ?
                new ObjectParameter("Distant", distant) :
                new ObjectParameter("Distant", typeof(int));
    
            return ((IObjectContextAdapter)this).ObjectContext.ExecuteFunction<GetSalePropertyNearBy_Result>("GetSalePropertyNearBy", saleTypeParameter, priceMaxParameter, priceMinParameter, bedroomParameter, floorSizeParameter, locationParameter, bestBuyParameter, offsetParameter, nextParameter, latParameter, lngParameter, distantParameter);
        }
    
        /// <summary>
        /// Like CreateUser, it takes two caller-built output parameters and fills in only the email
        /// and password inputs. The values of resultType and resultMessage become readable only
        /// after the returned rows have been fully enumerated or the result disposed.
        /// </summary>
        public virtual ObjectResult<VerifyUser_Result> VerifyUser(string email, string password, ObjectParameter resultType, ObjectParameter resultMessage)
        {
            var emailParameter = email != null ?
                new ObjectParameter("Email", email) :
                new ObjectParameter("Email", typeof(string));
    
            var passwordParameter = password != null ?
                new ObjectParameter("Password", password) :
                new ObjectParameter("Password", typeof(string));
    
            // The output parameters follow the inputs. If a caller passes null for one of them,
            // that null goes straight into the function call.
            return ((IObjectContextAdapter)this).ObjectContext.ExecuteFunction<VerifyUser_Result>("VerifyUser", emailParameter, passwordParameter, resultType, resultMessage);
        }
    
        /// <summary>
        /// Forwards both password and encrypPassword as given. No transformation of either value
        /// happens in this method, so any derivation of the second from the first must be done by
        /// the caller beforehand. The output parameters behave as in VerifyUser.
        /// </summary>
        public virtual ObjectResult<VerifyUserWeb_Result> VerifyUserWeb(string email, string password, string encrypPassword, ObjectParameter resultType, ObjectParameter resultMessage)
        {
            var emailParameter = email != null ?
                new ObjectParameter("Email", email) :
                new ObjectParameter("Email", typeof(string));
    
            var passwordParameter = password != null ?
                new ObjectParameter("Password", password) :
                new ObjectParameter("Password", typeof(string));
    
            var encrypPasswordParameter = encrypPassword != null ?
                new ObjectParameter("EncrypPassword", encrypPassword) :
                new ObjectParameter("EncrypPassword", typeof(string));
    
            return ((IObjectContextAdapter)this).ObjectContext.ExecuteFunction<VerifyUserWeb_Result>("VerifyUserWeb", emailParameter, passwordParameter, encrypPasswordParameter, resultType, resultMessage);
        }
    
        /// <summary>
        /// A further variant of the recent-rent call with the same five arguments, bound to the
        /// GetRecentRentPropertyTeldavel1 import and its own result type.
        /// </summary>
        public virtual ObjectResult<GetRecentRentPropertyTeldavel1_Result> GetRecentRentPropertyTeldavel1(string addressKeyword, string propertyType, string daerah, Nullable<int> limit, Nullable<long> userID)
        {
            var addressKeywordParameter = addressKeyword != null ?
                new ObjectParameter("AddressKeyword", addressKeyword) :
                new ObjectParameter("AddressKeyword", typeof(string));
    
            var propertyTypeParameter = propertyType != null ?
                new ObjectParameter("PropertyType", propertyType) :
                new ObjectParameter("PropertyType", typeof(string));
    
            var daerahParameter = daerah != null ?
                new ObjectParameter("Daerah", daerah) :
                new ObjectParameter("Daerah", typeof(string));
    
            var limitParameter = limit.HasValue ?
                new ObjectParameter("Limit", limit) :
                new ObjectParameter("Limit", typeof(int));
    
            var userIDParameter = userID.HasValue ?
                new ObjectParameter("UserID", userID) :
                new ObjectParameter("UserID", typeof(long));
    
            return ((IObjectContextAdapter)this).ObjectContext.ExecuteFunction<GetRecentRentPropertyTeldavel1_Result>("GetRecentRentPropertyTeldavel1", addressKeywordParameter, propertyTypeParameter, daerahParameter, limitParameter, userIDParameter);
        }
    
        /// <summary>
        /// The sale-side variant matching GetRecentRentPropertyTeldavel1, with the same five
        /// arguments and its own import and result type.
        /// </summary>
        public virtual ObjectResult<GetRecentSalePropertyTeldavel1_Result> GetRecentSalePropertyTeldavel1(string addressKeyword, string propertyType, string daerah, Nullable<int> limit, Nullable<long> userID)
        {
            var addressKeywordParameter = addressKeyword != null ?
                new ObjectParameter("AddressKeyword", addressKeyword) :
                new ObjectParameter("AddressKeyword", typeof(string));
    
            var propertyTypeParameter = propertyType != null ?
                new ObjectParameter("PropertyType", propertyType) :
                new ObjectParameter("PropertyType", typeof(string));
    
            var daerahParameter = daerah != null ?
                new ObjectParameter("Daerah", daerah) :
                new ObjectParameter("Daerah", typeof(string));
    
            var limitParameter = limit.HasValue ?
                new ObjectParameter("Limit", limit) :
                new ObjectParameter("Limit", typeof(int));
    
            var userIDParameter = userID.HasValue ?
                new ObjectParameter("UserID", userID) :
                new ObjectParameter("UserID", typeof(long));
    
            return ((IObjectContextAdapter)this).ObjectContext.ExecuteFunction<GetRecentSalePropertyTeldavel1_Result>("GetRecentSalePropertyTeldavel1", addressKeywordParameter, propertyTypeParameter, daerahParameter, limitParameter, userIDParameter);
        }
    
        /// <summary>
        /// The rent counterpart of GetSaleProperty. It takes rentType in place of saleType and has
        /// no bestBuy argument, so it sends twelve parameters. GetRentPropertyQTY takes the same
        /// filters without offset and next, so the two can be called with matching values side by
        /// side.
        /// </summary>
        public virtual ObjectResult<GetRentProperty_Result> GetRentProperty(string rentType, Nullable<long> priceMax, Nullable<long> priceMin, string project, Nullable<int> floorSize, Nullable<int> landSize, string location, Nullable<int> offset, Nullable<int> next, Nullable<int> floorSizeMin, Nullable<int> landSizeMin, string stateId)
        {
            var rentTypeParameter = rentType != null ?
                new ObjectParameter("RentType", rentType) :
                new ObjectParameter("RentType", typeof(string));
    
            var priceMaxParameter = priceMax.HasValue ?
                new ObjectParameter("PriceMax", priceMax) :
                new ObjectParameter("PriceMax", typeof(long));
    
            var priceMinParameter = priceMin.HasValue ?
                new ObjectParameter("PriceMin", priceMin) :
                new ObjectParameter("PriceMin", typeof(long));
    
            var projectParameter = project != null ?
                new ObjectParameter("Project", project) :
                new ObjectParameter("Project", typeof(string));
    
            var floorSizeParameter = floorSize.HasValue ?
                new ObjectParameter("FloorSize", floorSize) :
                new ObjectParameter("FloorSize", typeof(int));
    
            var landSizeParameter = landSize.HasValue ?
                new ObjectParameter("LandSize", landSize) :
                new ObjectParameter("LandSize", typeof(int));
    
            var locationParameter = location != null ?
                new ObjectParameter("Location", location) :
                new ObjectParameter("Location", typeof(string));
    
            var offsetParameter = offset.HasValue ?
                new ObjectParameter("offset", offset) :
                new ObjectParameter("offset", typeof(int));
    
            var nextParameter = next.HasValue ?
                new ObjectParameter("next", next) :
                new ObjectParameter("next", typeof(int));
    
            var floorSizeMinParameter = floorSizeMin.HasValue ?
                new ObjectParameter("FloorSizeMin", floorSizeMin) :
                new ObjectParameter("FloorSizeMin", typeof(int));
    
            var landSizeMinParameter = landSizeMin.HasValue ?
                new ObjectParameter("LandSizeMin", landSizeMin) :
                new ObjectParameter("LandSizeMin", typeof(int));
    
            var stateIdParameter = stateId != null ?
                new ObjectParameter("StateId", stateId) :
                new ObjectParameter("StateId", typeof(string));
    
            return ((IObjectContextAdapter)this).ObjectContext.ExecuteFunction<GetRentProperty_Result>("GetRentProperty", rentTypeParameter, priceMaxParameter, priceMinParameter, projectParameter, floorSizeParameter, landSizeParameter, locationParameter, offsetParameter, nextParameter, floorSizeMinParameter, landSizeMinParameter, stateIdParameter);
        }
    
        /// <summary>
        /// The rent counterpart of GetSalePropertyNearBy, without bestBuy. It sends eleven
        /// parameters, ending with Lat, Lng and Distant in that order.
        /// </summary>
        public virtual ObjectResult<GetRentPropertyNearBy_Result> GetRentPropertyNearBy(string rentType, Nullable<long> priceMax, Nullable<long> priceMin, Nullable<int> bedroom, Nullable<int> floorSize, string location, Nullable<int> offset, Nullable<int> next, Nullable<decimal> lat, Nullable<decimal> lng, Nullable<int> distant)
        {
            var rentTypeParameter = rentType != null ?
                new ObjectParameter("RentType", rentType) :
                new ObjectParameter("RentType", typeof(string));
    
            var priceMaxParameter = priceMax.HasValue ?
                new ObjectParameter("PriceMax", priceMax) :
                new ObjectParameter("PriceMax", typeof(long));
    
            var priceMinParameter = priceMin.HasValue ?
                new ObjectParameter("PriceMin", priceMin) :
                new ObjectParameter("PriceMin", typeof(long));
    
            var bedroomParameter = bedroom.HasValue ?
                new ObjectParameter("Bedroom", bedroom) :
                new ObjectParameter("Bedroom", typeof(int));
    
            var floorSizeParameter = floorSize.HasValue ?
                new ObjectParameter("FloorSize", floorSize) :
                new ObjectParameter("FloorSize", typeof(int));
    
            var locationParameter = location != null ?
                new ObjectParameter("Location", location) :
                new ObjectParameter("Location", typeof(string));
    
            var offsetParameter = offset.HasValue ?
                new ObjectParameter("offset", offset) :
                new ObjectParameter("offset", typeof(int));
    
            var nextParameter = next.HasValue ?
                new ObjectParameter("next", next) :
                new ObjectParameter("next", typeof(int));
    
            var latParameter = lat.HasValue ?
                new ObjectParameter("Lat", lat) :
                new ObjectParameter("Lat", typeof(decimal));
    
            var lngParameter = lng.HasValue ?
                new ObjectParameter("Lng", lng) :
                new ObjectParameter("Lng", typeof(decimal));
    
            var distantParameter = distant.HasValue ?
                new ObjectParameter("Distant", distant) :
                new ObjectParameter("Distant", typeof(int));
    
            return ((IObjectContextAdapter)this).ObjectContext.ExecuteFunction<GetRentPropertyNearBy_Result>("GetRentPropertyNearBy", rentTypeParameter, priceMaxParameter, priceMinParameter, bedroomParameter, floorSizeParameter, locationParameter, offsetParameter, nextParameter, latParameter, lngParameter, distantParameter);
        }
    
        /// <summary>
        /// Sends GetRentProperty's filters without offset and next and reads the result as nullable
        /// ints. A caller wanting a single figure takes the first element and must handle an empty
        /// result or a null element. For example, rentType "A" with every other argument null sends
        /// RentType = "A" and typed nulls for the other nine parameters.
        /// </summary>
        public virtual ObjectResult<Nullable<int>> GetRentPropertyQTY(string rentType, Nullable<long> priceMax, Nullable<long> priceMin, string project, Nullable<int> floorSize, Nullable<int> landSize, string location, Nullable<int> floorSizeMin, Nullable<int> landSizeMin, string stateId)
        {
            var rentTypeParameter = rentType != null ?
                new ObjectParameter("RentType", rentType) :
                new ObjectParameter("RentType", typeof(string));
    
            var priceMaxParameter = priceMax.HasValue ?
                new ObjectParameter("PriceMax", priceMax) :
                new ObjectParameter("PriceMax", typeof(long));
    
            var priceMinParameter = priceMin.HasValue ?
                new ObjectParameter("PriceMin", priceMin) :
                new ObjectParameter("PriceMin", typeof(long));
    
            var projectParameter = project != null ?
                new ObjectParameter("Project", project) :
                new ObjectParameter("Project", typeof(string));
    
            var floorSizeParameter = floorSize.HasValue ?
                new ObjectParameter("FloorSize", floorSize) :
                new ObjectParameter("FloorSize", typeof(int));
    
            var landSizeParameter = landSize.HasValue ?
                new ObjectParameter("LandSize", landSize) :
                new ObjectParameter("LandSize", typeof(int));
    
            var locationParameter = location != null ?
                new ObjectParameter("Location", location) :
                new ObjectParameter("Location", typeof(string));
    
            var floorSizeMinParameter = floorSizeMin.HasValue ?
                new ObjectParameter("FloorSizeMin", floorSizeMin) :
                new ObjectParameter("FloorSizeMin", typeof(int));
    
            var landSizeMinParameter = landSizeMin.HasValue ?
                new ObjectParameter("LandSizeMin", landSizeMin) :
                new ObjectParameter("LandSizeMin", typeof(int));
    
            var stateIdParameter = stateId != null ?
                new ObjectParameter("StateId", stateId) :
                new ObjectParameter("StateId", typeof(string));
    
            return ((IObjectContextAdapter)this).ObjectContext.ExecuteFunction<Nullable<int>>("GetRentPropertyQTY", rentTypeParameter, priceMaxParameter, priceMinParameter, projectParameter, floorSizeParameter, landSizeParameter, locationParameter, floorSizeMinParameter, landSizeMinParameter, stateIdParameter);
        }
    
        /// <summary>
        /// The sale-side counterpart of GetRentPropertyQTY. It keeps bestBuy, so it sends eleven
        /// parameters and likewise returns nullable ints.
        /// </summary>
        public virtual ObjectResult<Nullable<int>> GetSalePropertyQty(string saleType, Nullable<long> priceMax, Nullable<long> priceMin, string project, Nullable<int> floorSize, Nullable<int> landSize, string location, Nullable<int> bestBuy, Nullable<int> floorSizeMin, Nullable<int> landSizeMin, string stateId)
        {
            var saleTypeParameter = saleType != null ?
                new ObjectParameter("SaleType", saleType) :
                new ObjectParameter("SaleType", typeof(string));
    
            var priceMaxParameter = priceMax.HasValue ?
                new ObjectParameter("PriceMax", priceMax) :
                new ObjectParameter("PriceMax", typeof(long));
    
            var priceMinParameter = priceMin.HasValue ?
                new ObjectParameter("PriceMin", priceMin) :
                new ObjectParameter("PriceMin", typeof(long));
    
            var projectParameter = project != null ?
                new ObjectParameter("Project", project) :
                new ObjectParameter("Project", typeof(string));
    
            var floorSizeParameter = floorSize.HasValue ?
                new ObjectParameter("FloorSize", floorSize) :
                new ObjectParameter("FloorSize", typeof(int));
    
            var landSizeParameter = landSize.HasValue ?
                new ObjectParameter("LandSize", landSize) :
                new ObjectParameter("LandSize", typeof(int));
    
            var locationParameter = location != null ?
                new ObjectParameter("Location", location) :
                new ObjectParameter("Location", typeof(string));
    
            var bestBuyParameter = bestBuy.HasValue ?
                new ObjectParameter("BestBuy", bestBuy) :
                new ObjectParameter("BestBuy", typeof(int));
    
            var floorSizeMinParameter = floorSizeMin.HasValue ?
                new ObjectParameter("FloorSizeMin", floorSizeMin) :
                new ObjectParameter("FloorSizeMin", typeof(int));
    
            var landSizeMinParameter = landSizeMin.HasValue ?
                new ObjectParameter("LandSizeMin", landSizeMin) :
                new ObjectParameter("LandSizeMin", typeof(int));
    
            var stateIdParameter = stateId != null ?
                new ObjectParameter("StateId", stateId) :
                new ObjectParameter("StateId", typeof(string));
    
            return ((IObjectContextAdapter)this).ObjectContext.ExecuteFunction<Nullable<int>>("GetSalePropertyQty", saleTypeParameter, priceMaxParameter, priceMinParameter, projectParameter, floorSizeParameter, landSizeParameter, locationParameter, bestBuyParameter, floorSizeMinParameter, landSizeMinParameter, stateIdParameter);
        }
    
        /// <summary>
        /// A parameterless call to the GetPropertyDirectory import, returning rows of
        /// GetPropertyDirectory_Result.
        /// </summary>
        public virtual ObjectResult<GetPropertyDirectory_Result> GetPropertyDirectory()
        {
            return ((IObjectContextAdapter)this).ObjectContext.ExecuteFunction<GetPropertyDirectory_Result>("GetPropertyDirectory");
        }
    
        /// <summary>
        /// A single Guid lookup. An unset propertyID is sent as a typed null Guid, and what comes
        /// back for it depends on the function.
        /// </summary>
        public virtual ObjectResult<GetPropertyDetail_Result> GetPropertyDetail(Nullable<System.Guid> propertyID)
        {
            var propertyIDParameter = propertyID.HasValue ?
                new ObjectParameter("PropertyID", propertyID) :
                new ObjectParameter("PropertyID", typeof(System.Guid));
    
            return ((IObjectContextAdapter)this).ObjectContext.ExecuteFunction<GetPropertyDetail_Result>("GetPropertyDetail", propertyIDParameter);
        }
    
        /// <summary>
        /// Takes the same PropertyID as GetPropertyDetail plus a ListType string and calls a
        /// separate import with its own result type. Passing null for either sends a typed null.
        /// </summary>
        public virtual ObjectResult<GetPropertyDetailV2_Result> GetPropertyDetailV2(Nullable<System.Guid> propertyID, string listType)
        {
            var propertyIDParameter = propertyID.HasValue ?
                new ObjectParameter("PropertyID", propertyID) :
                new ObjectParameter("PropertyID", typeof(System.Guid));
    
            var listTypeParameter = listType != null ?
                new ObjectParameter("ListType", listType) :
                new ObjectParameter("ListType", typeof(string));
    
            return ((IObjectContextAdapter)this).ObjectContext.ExecuteFunction<GetPropertyDetailV2_Result>("GetPropertyDetailV2", propertyIDParameter, listTypeParameter);
        }
    
        /// <summary>
        /// Result rows map to plain strings, one per row, so each element is a single column value
        /// and may be null.
        /// </summary>
        public virtual ObjectResult<string> GetJobPositions()
        {
            return ((IObjectContextAdapter)this).ObjectContext.ExecuteFunction<string>("GetJobPositions");
        }
    
        /// <summary>
        /// Uses the non-generic ExecuteFunction, which maps no result set and returns an int: the
        /// rows-affected figure the provider reports for the command. Any rows the function returns
        /// are not read. All six inputs are strings and are forwarded unchanged.
        /// </summary>
        public virtual int InsertJobCandidate(string name, string handphone, string gender, string iCNo, string homeAddress, string position)
        {
            var nameParameter = name != null ?
                new ObjectParameter("Name", name) :
                new ObjectParameter("Name", typeof(string));
    
            var handphoneParameter = handphone != null ?
                new ObjectParameter("Handphone", handphone) :
                new ObjectParameter("Handphone", typeof(string));
    
            var genderParameter = gender != null ?
                new ObjectParameter("Gender", gender) :
                new ObjectParameter("Gender", typeof(string));
    
            var iCNoParameter = iCNo != null ?
                new ObjectParameter("ICNo", iCNo) :
                new ObjectParameter("ICNo", typeof(string));
    
            var homeAddressParameter = homeAddress != null ?
                new ObjectParameter("HomeAddress", homeAddress) :
                new ObjectParameter("HomeAddress", typeof(string));
    
            var positionParameter = position != null ?
                new ObjectParameter("Position", position) :
                new ObjectParameter("Position", typeof(string));
    
            return ((IObjectContextAdapter)this).ObjectContext.ExecuteFunction("InsertJobCandidate", nameParameter, handphoneParameter, genderParameter, iCNoParameter, homeAddressParameter, positionParameter);
        }
    
        /// <summary>
        /// Sends fourteen string inputs, including three URL and photo-id pairs, followed by the
        /// caller-built retID output parameter. Price is a string here and goes through as text.
        /// Any unused pair can be null and is sent as typed nulls. The value of retID is set only
        /// after the returned strings have been fully read or the result disposed.
        /// </summary>
        public virtual ObjectResult<string> UserSubmitListing(string name, string phone, string email, string company, string price, string address, string remark, string submissionType, string uRL1, string photoId1, string uRL2, string photoId2, string uRL3, string photoId3, ObjectParameter retID)
        {
            var nameParameter = name != null ?
                new ObjectParameter("Name", name) :
                new ObjectParameter("Name", typeof(string));
    
            var phoneParameter = phone != null ?
                new ObjectParameter("Phone", phone) :
                new ObjectParameter("Phone", typeof(string));
    
            var emailParameter = email != null ?
                new ObjectParameter("Email", email) :
                new ObjectParameter("Email", typeof(string));
    
            var companyParameter = company != null ?
                new ObjectParameter("Company", company) :
                new ObjectParameter("Company", typeof(string));
    
            var priceParameter = price != null ?
                new ObjectParameter("Price", price) :
                new ObjectParameter("Price", typeof(string));
    
            var addressParameter = address != null ?
                new ObjectParameter("Address", address) :
                new ObjectParameter("Address", typeof(string));
    
            var remarkParameter = remark != null ?
                new ObjectParameter("Remark", remark) :
                new ObjectParameter("Remark", typeof(string));
    
            var submissionTypeParameter = submissionType != null ?
                new ObjectParameter("SubmissionType", submissionType) :
                new ObjectParameter("SubmissionType", typeof(string));
    
            var uRL1Parameter = uRL1 != null ?
                new ObjectParameter("URL1", uRL1) :
                new ObjectParameter("URL1", typeof(string));
    
            var photoId1Parameter = photoId1 != null ?
                new ObjectParameter("PhotoId1", photoId1) :
                new ObjectParameter("PhotoId1", typeof(string));
    
            var uRL2Parameter = uRL2 != null ?
                new ObjectParameter("URL2", uRL2) :
                new ObjectParameter("URL2", typeof(string));
    
            var photoId2Parameter = photoId2 != null ?
                new ObjectParameter("PhotoId2", photoId2) :
                new ObjectParameter("PhotoId2", typeof(string));
    
            var uRL3Parameter = uRL3 != null ?
                new ObjectParameter("URL3", uRL3) :
                new ObjectParameter("URL3", typeof(string));
    
            var photoId3Parameter = photoId3 != null ?
                new ObjectParameter("PhotoId3", photoId3) :
                new ObjectParameter("PhotoId3", typeof(string));
    
            // retID is passed last and untouched, so the caller must create it with the name and
            // type the import declares for its output parameter.
            return ((IObjectContextAdapter)this).ObjectContext.ExecuteFunction<string>("UserSubmitListing", nameParameter, phoneParameter, emailParameter, companyParameter, priceParameter, addressParameter, remarkParameter, submissionTypeParameter, uRL1Parameter, photoId1Parameter, uRL2Parameter, photoId2Parameter, uRL3Parameter, photoId3Parameter, retID);
        }
    
        /// <summary>
        /// Unlike UserSubmitListing, price here is a nullable decimal. A null is sent as a typed
        /// null decimal, and a value such as 350000.50 keeps its exact digits. The other nine
        /// inputs are strings, and the result is read as a sequence of strings.
        /// </summary>
        public virtual ObjectResult<string> UserWantBuyRent(string name, string phone, string email, string company, string locationKeyword, string propertyType, string submissionType, Nullable<decimal> price, string useInvest, string remark)
        {
            var nameParameter = name != null ?
                new ObjectParameter("Name", name) :
                new ObjectParameter("Name", typeof(string));
    
            var phoneParameter = phone != null ?
                new ObjectParameter("Phone", phone) :
                new ObjectParameter("Phone", typeof(string));
    
            var emailParameter = email != null ?
                new ObjectParameter("Email", email) :
                new ObjectParameter("Email", typeof(string));
    
            var companyParameter = company != null ?
                new ObjectParameter("Company", company) :
                new ObjectParameter("Company", typeof(string));
    
            var locationKeywordParameter = locationKeyword != null ?
                new ObjectParameter("LocationKeyword", locationKeyword) :
                new ObjectParameter("LocationKeyword", typeof(string));
    
            var propertyTypeParameter = propertyType != null ?
                new ObjectParameter("PropertyType", propertyType) :
                new ObjectParameter("PropertyType", typeof(string));
    
            var submissionTypeParameter = submissionType != null ?
                new ObjectParameter("SubmissionType", submissionType) :
                new ObjectParameter("SubmissionType", typeof(string));
    
            var priceParameter = price.HasValue ?
                new ObjectParameter("Price", price) :
                new ObjectParameter("Price", typeof(decimal));
    
            var useInvestParameter = useInvest != null ?
                new ObjectParameter("UseInvest", useInvest) :
                new ObjectParameter("UseInvest", typeof(string));
    
            var remarkParameter = remark != null ?
                new ObjectParameter("Remark", remark) :
                new ObjectParameter("Remark", typeof(string));
    
            return ((IObjectContextAdapter)this).ObjectContext.ExecuteFunction<string>("UserWantBuyRent", nameParameter, phoneParameter, emailParameter, companyParameter, locationKeywordParameter, propertyTypeParameter, submissionTypeParameter, priceParameter, useInvestParameter, remarkParameter);
        }
    
        /// <summary>
        /// Like InsertJobCandidate, it returns the provider's rows-affected figure instead of a
        /// result set. Passing null for photoId sends a typed null, and what that does is decided
        /// by the function.
        /// </summary>
        public virtual int DeletePictureByPhotoId(string photoId)
        {
            var photoIdParameter = photoId != null ?
                new ObjectParameter("PhotoId", photoId) :
                new ObjectParameter("PhotoId", typeof(string));
    
            return ((IObjectContextAdapter)this).ObjectContext.ExecuteFunction("DeletePictureByPhotoId", photoIdParameter);
        }
    
        /// <summary>
        /// A parameterless call to the GetSettings import, returning rows of GetSettings_Result.
        /// </summary>
        public virtual ObjectResult<GetSettings_Result> GetSettings()
        {
            return ((IObjectContextAdapter)this).ObjectContext.ExecuteFunction<GetSettings_Result>("GetSettings");
        }
    
        /// <summary>
        /// Sends Name and Email together. Either may be null and is then a typed null; the function
        /// decides how a missing one is matched.
        /// </summary>
        public virtual ObjectResult<GetUserByNameEmail_Result> GetUserByNameEmail(string name, string email)
        {
            var nameParameter = name != null ?
                new ObjectParameter("Name", name) :
                new ObjectParameter("Name", typeof(string));
    
            var emailParameter = email != null ?
                new ObjectParameter("Email", email) :
                new ObjectParameter("Email", typeof(string));
    
            return ((IObjectContextAdapter)this).ObjectContext.ExecuteFunction<GetUserByNameEmail_Result>("GetUserByNameEmail", nameParameter, emailParameter);
        }

        /// <summary>
        /// A parameterless call to the GetBestBuyAllSaleProperty import. The rows stream from an
        /// open reader until enumerated or disposed.
        /// </summary>
        public virtual ObjectResult<GetBestBuyAllSaleProperty_Result> GetBestBuyAllSaleProperty()
        {
            return ((IObjectContextAdapter)this).ObjectContext.ExecuteFunction<GetBestBuyAllSaleProperty_Result>("GetBestBuyAllSaleProperty");
        }
    
        /// <summary>
        /// A parameterless call to the import named GetGellery, which must match the model exactly
        /// as spelled.
        /// </summary>
        public virtual ObjectResult<GetGellery_Result> GetGellery()
        {
            return ((IObjectContextAdapter)this).ObjectContext.ExecuteFunction<GetGellery_Result>("GetGellery");
        }
    
        /// <summary>
        /// Sends the agent's name as a string. GetRentPropertyByAgent takes the same argument for
        /// the rent side, so a caller can pass one value to both.
        /// </summary>
        public virtual ObjectResult<GetSalePropertyByAgent_Result> GetSalePropertyByAgent(string agentName)
        {
            var agentNameParameter = agentName != null ?
                new ObjectParameter("AgentName", agentName) :
                new ObjectParameter("AgentName", typeof(string));
    
            return ((IObjectContextAdapter)this).ObjectContext.ExecuteFunction<GetSalePropertyByAgent_Result>("GetSalePropertyByAgent", agentNameParameter);
        }
    
        /// <summary>
        /// A parameterless call to the GetAgents import, returning rows of GetAgents_Result.
        /// </summary>
        public virtual ObjectResult<GetAgents_Result> GetAgents()
        {
            return ((IObjectContextAdapter)this).ObjectContext.ExecuteFunction<GetAgents_Result>("GetAgents");
        }
    
        /// <summary>
        /// The rent counterpart of GetSalePropertyByAgent, with the same AgentName parameter and
        /// its own import and result type.
        /// </summary>
        public virtual ObjectResult<GetRentPropertyByAgent_Result> GetRentPropertyByAgent(string agentName)
        {
            var agentNameParameter = agentName != null ?
                new ObjectParameter("AgentName", agentName) :
                new ObjectParameter("AgentName", typeof(string));
    
            return ((IObjectContextAdapter)this).ObjectContext.ExecuteFunction<GetRentPropertyByAgent_Result>("GetRentPropertyByAgent", agentNameParameter);
        }
    
        /// <summary>
        /// A parameterless call to the GetAllNewRentProperty import. Like every reader here, it
        /// runs the function at the call and can be enumerated only once.
        /// </summary>
        public virtual ObjectResult<GetAllNewRentProperty_Result> GetAllNewRentProperty()
        {
            return ((IObjectContextAdapter)this).ObjectContext.ExecuteFunction<GetAllNewRentProperty_Result>("GetAllNewRentProperty");
        }
    
        /// <summary>
        /// A parameterless call to the GetAllNewSaleProperty import, the sale-side partner of
        /// GetAllNewRentProperty.
        /// </summary>
        public virtual ObjectResult<GetAllNewSaleProperty_Result> GetAllNewSaleProperty()
        {
            return ((IObjectContextAdapter)this).ObjectContext.ExecuteFunction<GetAllNewSaleProperty_Result>("GetAllNewSaleProperty");
        }
    }
}
