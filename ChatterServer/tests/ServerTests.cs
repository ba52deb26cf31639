/*
 * Runs end-to-end checks of the chat server over loopback TCP. Each test starts a real server on a
 * free port, connects clients that queue every line they receive, and asserts the exact lines in
 * order. Join consumes and checks the user list that arrives first for each client, so later Next
 * calls see only what the test's own sends cause. An unexpected extra line would shift every later
 * assertion.
 */
using System;
using System.Collections.Concurrent;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using Chatter_Server;
using Winsock_Orcas;
using Xunit;

namespace Chatter_Server_Tests
{
    /// <summary>The real server on a free loopback port, with the socket component as each chat client.</summary>
    public class ServerTests : IDisposable
    {
        /// <summary>
        /// Every client socket is recorded so Dispose can close it after each test, including one
        /// that failed midway.
        /// </summary>
        private readonly ConcurrentBag<Winsock> _clients = new ConcurrentBag<Winsock>();
        private int _port;

        private class Client
        {
            public readonly Winsock Socket = new Winsock();
            /// <summary>
            /// The socket's DataArrival handler fills this on another thread, and Next drains it on
            /// the test thread.
            /// </summary>
            public readonly BlockingCollection<string> Lines = new BlockingCollection<string>();

            public string Next()
            {
                string line;
                // Waits up to 10 seconds for a line and fails the test with "nothing arrived" if
                // none came.
                Assert.True(Lines.TryTake(out line, 10000), "nothing arrived");
                return line;
            }

            public void Send(string text)
            {
                Socket.Send(text);
            }
        }

        private static string[] Users(string line)
        {
            Assert.StartsWith("/users ", line);
            // Skips the 7 characters of "/users " and sorts ordinally, so the check does not
            // depend on the server's order; uppercase sorts first, so Guest1 comes before alice.
            return line.Substring(7).Split(' ').OrderBy(name => name, StringComparer.Ordinal).ToArray();
        }

        /// <summary>Starts the server; with no context, the sockets raise their events directly, in order.</summary>
        private void StartServer()
        {
            SynchronizationContext.SetSynchronizationContext(null);
            // Port 0 lets the system pick a free port, which is released at once for the server to
            // bind.
            TcpListener free = new TcpListener(IPAddress.Loopback, 0);
            free.Start();
            _port = ((IPEndPoint)free.LocalEndpoint).Port;
            free.Stop();
            Assert.True(new ChatterServer(_port).Start());
        }

        /// <summary>Connects a client and takes the user list the server sends it on joining.</summary>
        private Client Join(params string[] users)
        {
            // users is the expected list and must already be in ordinal order, since it is
            // compared with the sorted result.
            Client client = new Client();
            // Each arrival is read once with Get and queued, so lines keep the order in which the
            // socket raised them.
            client.Socket.DataArrival += (s, e) => client.Lines.Add((string)client.Socket.Get());
            _clients.Add(client.Socket);
            client.Socket.Connect("localhost", _port);
            Assert.Equal(users, Users(client.Next()));
            return client;
        }

        public void Dispose()
        {
            foreach (Winsock socket in _clients)
            {
                socket.Close();
            }
        }

        [Fact]
        public void JoiningUsersAreNamedAndChatGoesToAll()
        {
            StartServer();
            Client guest = Join("Guest");
            Client guest1 = Join("Guest", "Guest1");
            // Guest1's joining broadcasts a new list, and guest must consume it before the chat
            // line.
            Assert.Equal(new[] { "Guest", "Guest1" }, Users(guest.Next()));

            // A slash inside the text does not make this a command; the whole line is chat and
            // reaches both clients.
            guest1.Send("hello /all");
            Assert.Equal("Guest1: hello /all", guest.Next());
            Assert.Equal("Guest1: hello /all", guest1.Next());
        }

        [Fact]
        public void NickRenamesUnlessTheNameIsTaken()
        {
            StartServer();
            Client guest = Join("Guest");
            Client guest1 = Join("Guest", "Guest1");
            // Discards the list that guest received when guest1 joined.
            guest.Next();

            guest.Send("/nick Guest1");
            Assert.Equal("The name Guest1 is taken.", guest.Next());
            guest.Send("/nick alice");
            // guest1 gets the announcement and then the new list; the rejected attempt sent
            // nothing to guest1.
            Assert.Equal("Guest is now known as alice", guest1.Next());
            Assert.Equal(new[] { "Guest1", "alice" }, Users(guest1.Next()));
            Assert.Equal("Guest is now known as alice", guest.Next());
        }

        [Fact]
        public void MsgGoesToTheNamedUserOnly()
        {
            StartServer();
            Client guest = Join("Guest");
            Client guest1 = Join("Guest", "Guest1");
            guest.Next();

            guest.Send("/msg nobody hi");
            Assert.Equal("No such user: nobody", guest.Next());
            // The lowercase name still reaches Guest1, because the lookup ignores case.
            guest.Send("/msg guest1 just you");
            Assert.Equal("Guest (private): just you", guest1.Next());
            // Had the private message been echoed to the sender, this Next would return it instead
            // of the ping.
            guest.Send("ping");
            Assert.Equal("Guest: ping", guest.Next());
        }

        [Fact]
        public void LoginAnswersAndBadCommandsGetOneLine()
        {
            StartServer();
            Client guest = Join("Guest");

            // Each malformed command must produce exactly one reply, or the following Next would
            // read a leftover line.
            guest.Send("/login bob secret");
            Assert.Equal("Logged in as bob.", guest.Next());
            guest.Send("/login bob");
            Assert.Equal("Usage: /login <user> <password>", guest.Next());
            guest.Send("/msg Guest");
            Assert.Equal("Usage: /msg <name> <text>", guest.Next());
            guest.Send("/nick");
            Assert.Equal("Usage: /nick <name>", guest.Next());
            guest.Send("/dance");
            Assert.Equal("Unknown command: /dance", guest.Next());
        }

        [Fact]
        public void LeavingRemovesTheUser()
        {
            StartServer();
            Client guest = Join("Guest");
            Client guest1 = Join("Guest", "Guest1");
            guest.Next();

            // Closing the client makes the server drop the user and send the remaining client a
            // list without Guest.
            guest.Socket.Close();
            Assert.Equal(new[] { "Guest1" }, Users(guest1.Next()));
            // The freed name goes to the next joiner, which arrives as Guest beside Guest1.
            Join("Guest", "Guest1");
        }
    }
}
