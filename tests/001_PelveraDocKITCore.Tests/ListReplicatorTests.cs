using System;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using Microsoft.SharePoint.Client;
using Moq;
using Pelvera.DocKIT.Core.Azure;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.Utilities;
using SharePointStandIn;
using Xunit;

namespace Pelvera.DocKIT.Core.Tests
{
    [Collection("Core")]
    public class ListReplicatorTests
    {
        private const string ListId = "5f0c1d2e-0000-4000-8000-000000000001";

        /// <summary>A target site that holds the rating site columns and an empty list.</summary>
        private static readonly string Farm = "{\"Version\":\"16.0.0.5000\",\"Sites\":[{\"RootWeb\":{\"Title\":\"Target\",\"ServerRelativeUrl\":\"/sites/target\",\"Fields\":["
            + Column("61E204E1-FE49-4432-9581-661526A68790", "LikesCount", "Integer") + ","
            + Column("c38f99e4-8071-4bd6-ba60-3d7ac21f8b2f", "AverageRating", "Number") + ","
            + Column("534de67c-b2a8-4277-acb7-0870f5adf221", "RatingCount", "Integer") + ","
            + Column("e4ea840a-eb10-4e57-8480-9b8dd2d70025", "RatedBy", "UserMulti") + ","
            + Column("d2cb0f49-4eb1-4a8d-b046-b096255d67ec", "Ratings", "Note") + ","
            + Column("F98F612F-7E0C-4e25-9A1A-5FB4552549BA", "LikedBy", "UserMulti")
            + "],\"Lists\":[{\"Id\":\"" + ListId + "\",\"Title\":\"Articles\",\"RootFolderUrl\":\"/sites/target/Lists/Articles\",\"Views\":[{\"Title\":\"All Items\",\"DefaultView\":true}]}]}}]}";

        private static string Column(string id, string name, string type) =>
            "{\"Id\":\"" + id + "\",\"InternalName\":\"" + name + "\",\"Title\":\"" + name + "\",\"TypeAsString\":\"" + type + "\"}";

        /// <summary>A source list with likes turned on gets the like and rating columns and its voting setting on the target list.</summary>
        [Fact]
        public async Task ALikedSourceListGetsItsRatingColumnsOnTheTarget()
        {
            string folder = Path.Combine(Path.GetTempPath(), "replicator-" + Guid.NewGuid().ToString("N"));
            using (var server = StandInServer.StartOnFreePort(folder))
            {
                server.Seed(Farm);
                string url = server.BaseUrl + "/sites/target";
                var context = new SPOnlineClaimsContext();
                var source = new Mock<ISPListInfo>();
                source.SetupGet(l => l.IsRatingEnabled).Returns(true);
                source.SetupGet(l => l.VotingExperienceType).Returns(VotingExperience.Likes);

                using (var client = new CMPackageCloudStorageClient(context, new ProjectSettings { Name = "Replication" }))
                {
                    var replicator = new SPOnlineListReplicator(client, new SPWebCache(context, new Uri(url)), url, source.Object, ListId, "Articles", "/sites/target/Lists/Articles");
                    Assert.True(await replicator.CreateList(source.Object, url, ListId, 100));
                }

                using (var target = context.CreateClientContext(url))
                {
                    var list = target.Web.Lists.GetById(new Guid(ListId));
                    target.Load(list.Fields);
                    target.Load(list.RootFolder, f => f.Properties);
                    target.ExecuteQuery();
                    var names = list.Fields.Select(f => f.InternalName).ToList();
                    Assert.Contains("LikesCount", names);
                    Assert.Contains("AverageRating", names);
                    Assert.Equal("2", list.RootFolder.Properties["vti_voteexperienceoptions"]);
                }
            }
        }
    }
}
