/*
 * Checks the user collection's default naming and its name lookups directly, without sockets.
 */
using System;
using Chatter_Server;
using Xunit;

namespace Chatter_Server_Tests
{
    public class UserCollectionTests
    {
        private static string NameOf(UserCollection users, Guid gid)
        {
            return ((User)users[gid]).UserName;
        }

        [Fact]
        public void NewUsersTakeTheFirstFreeGuestName()
        {
            UserCollection users = new UserCollection();
            Guid[] gids = { Guid.NewGuid(), Guid.NewGuid(), Guid.NewGuid(), Guid.NewGuid() };

            users.Add(gids[0]);
            users.Add(gids[1]);
            users.Add(gids[2]);
            Assert.Equal(new[] { "Guest", "Guest1", "Guest2" }, new[] { NameOf(users, gids[0]), NameOf(users, gids[1]), NameOf(users, gids[2]) });
            // Removing Guest1 leaves a gap, and the next user fills it instead of getting Guest3.
            users.Remove(gids[1]);
            users.Add(gids[3]);
            Assert.Equal("Guest1", NameOf(users, gids[3]));
        }

        [Fact]
        public void FindUsrAndHasNameMatchNames()
        {
            UserCollection users = new UserCollection();
            Guid gid = Guid.NewGuid();
            users.Add(gid);
            ((User)users[gid]).UserName = "Alice";

            // FindUsr ignores case by default, matches exactly when its second argument is true,
            // and returns Guid.Empty when nothing matches; HasName is case-sensitive.
            Assert.Equal(gid, users.FindUsr("alice"));
            Assert.Equal(Guid.Empty, users.FindUsr("alice", true));
            Assert.Equal(gid, users.FindUsr("Alice", true));
            Assert.Equal(Guid.Empty, users.FindUsr("bob"));
            Assert.True(users.HasName("Alice"));
            Assert.False(users.HasName("alice"));
        }
    }
}
