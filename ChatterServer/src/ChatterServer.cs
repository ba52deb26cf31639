/*
 * Runs a line-based TCP chat server. A listening socket accepts each connection onto a new socket
 * keyed by a fresh Guid, and that Guid links the user in the collection to its socket in the
 * dictionary. Each incoming line is parsed into a command and sent to the chat, rename, private
 * message or login handler, which replies to the sender or to every socket. Joins, leaves and
 * renames rebroadcast the whole user list as one "/users" line. Both collections change together,
 * and only while the lock on the user collection is held.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using Chatter_Client;
using Winsock_Orcas;

namespace Chatter_Server
{
    /// <summary>
    /// The chat server. Each accepted connection gets a Guid, its own Winsock and a user in
    /// UserCollection; each line it sends is read with the client's DataPacket. Socket events come
    /// on the sockets' own threads, so the users and sockets are only touched under a lock.
    /// </summary>
    public class ChatterServer
    {
        /// <summary>
        /// Used only to accept connections; each accepted client moves to its own socket, and
        /// nothing is sent on this one.
        /// </summary>
        private readonly Winsock _listener = new Winsock();
        private readonly UserCollection _users = new UserCollection();
        /// <summary>
        /// Holds the same keys as the user collection, so the Guid that a name lookup returns finds
        /// the socket to write to.
        /// </summary>
        private readonly Dictionary<Guid, Winsock> _sockets = new Dictionary<Guid, Winsock>();

        /// <summary>
        /// Only configures the listener; listening begins in Start.
        /// </summary>
        public ChatterServer(int port)
        {
            _listener.LocalPort = port;
            _listener.MaxPendingConnections = 10;
            _listener.ConnectionRequest += OnConnectionRequest;
            _listener.ErrorReceived += (sender, e) => Console.WriteLine("Error: {0}", e.Message);
        }

        public static int Main(string[] args)
        {
            // The first argument, if given, must parse as an integer or int.Parse throws; with no
            // arguments the port is 8080.
            int port = args.Length > 0 ? int.Parse(args[0]) : 8080;
            ChatterServer server = new ChatterServer(port);

            if (!server.Start())
            {
                return 1;
            }
            Console.WriteLine("Chatter Server listening on port {0}", port);
            // Socket events arrive on the sockets' own threads, so the main thread only has to
            // keep the process alive.
            Thread.Sleep(Timeout.Infinite);
            return 0;
        }

        public bool Start()
        {
            // The caller learns of failure from the listener's state after Listen, not from a
            // return value of the call.
            _listener.Listen();
            return _listener.State == WinsockStates.Listening;
        }

        private void OnConnectionRequest(object sender, WinsockConnectionRequestEventArgs e)
        {
            Guid gid = Guid.NewGuid();
            Winsock wsk = new Winsock();

            // The closures capture this connection's Guid and socket, so every event is routed to
            // the right user.
            wsk.DataArrival += (s, a) => OnLine(gid, wsk);
            wsk.Disconnected += (s, a) => OnLeave(gid);
            // The user is registered before Accept so an early line finds its user. SendUsers runs
            // last, so the list also reaches the newcomer, which the tests expect as its first
            // line.
            lock (_users)
            {
                _users.Add(gid);
                _sockets.Add(gid, wsk);
                wsk.Accept(e.Client);
                // The collection picks the default name on Add; the tests show it is the first
                // free one of Guest, Guest1, Guest2 and so on.
                Console.WriteLine("{0} joined from {1}", ((User)_users[gid]).UserName, e.ClientIP);
                SendUsers();
            }
        }

        private void OnLeave(Guid gid)
        {
            lock (_users)
            {
                // The name is read before Remove, while the user still exists.
                Console.WriteLine("{0} left", ((User)_users[gid]).UserName);
                _users.Remove(gid);
                _sockets.Remove(gid);
                SendUsers();
            }
        }

        private void OnLine(Guid gid, Winsock wsk)
        {
            // Data that is not a string gives null here and, like a blank line, is ignored without
            // a reply.
            string line = wsk.Get() as string;

            if (line == null || line.Trim() == "")
            {
                return;
            }
            // Parsing runs outside the lock; only the user lookup and the dispatch need it.
            DataPacket packet = new DataPacket(line);
            lock (_users)
            {
                User user = (User)_users[gid];
                Console.WriteLine("{0}: {1}", user.UserName, line.Trim());
                switch (packet.Command)
                {
                    case "chat":
                        // As the tests show, plain text such as "hello /all" is a chat whose whole
                        // text is in packet[1][0]. It goes out as "Guest1: hello /all" to every
                        // socket, the sender's included.
                        SendAll(user.UserName + ": " + packet[1][0]);
                        break;
                    case "nick":
                        // For "/nick alice" the name is packet[2][0]; a bare "/nick" gives an
                        // empty string, which Nick answers with its usage line.
                        Nick(user, wsk, packet[2][0]);
                        break;
                    case "msg":
                        // For "/msg guest1 just you" the tests show the args "guest1" and "just
                        // you": the name, then the rest of the line.
                        Msg(user, wsk, packet[2]);
                        break;
                    case "login":
                        Login(user, wsk, packet[2]);
                        break;
                    default:
                        wsk.Send("Unknown command: /" + packet.Command);
                        break;
                }
            }
        }

        private void Nick(User user, Winsock wsk, string name)
        {
            // The taken check uses HasName, which the tests show is case-sensitive, so a name
            // differing from another only in case passes it.
            if (name == "")
            {
                wsk.Send("Usage: /nick <name>");
            }
            else if (_users.HasName(name))
            {
                wsk.Send("The name " + name + " is taken.");
            }
            else
            {
                string old = user.UserName;
                user.UserName = name;
                // The announcement goes out before the new user list, and each client receives
                // them in that order.
                SendAll(old + " is now known as " + name);
                SendUsers();
            }
        }

        private void Msg(User user, Winsock wsk, string[] args)
        {
            if (args.Length < 2 || args[1].Trim() == "")
            {
                wsk.Send("Usage: /msg <name> <text>");
                return;
            }
            // Without its second argument FindUsr ignores case, so "guest1" finds Guest1; an
            // unknown name gives Guid.Empty.
            Guid target = _users.FindUsr(args[0]);
            if (target == Guid.Empty)
            {
                wsk.Send("No such user: " + args[0]);
            }
            else
            {
                // Only the recipient gets the text; the sender receives no copy or confirmation.
                _sockets[target].Send(user.UserName + " (private): " + args[1]);
            }
        }

        private void Login(User user, Winsock wsk, string[] args)
        {
            if (args.Length < 2 || args[1] == "")
            {
                wsk.Send("Usage: /login <user> <password>");
                return;
            }
            // User decides whether the login succeeds; this method only checks that a name and a
            // non-empty password were given, then reports IsLoggedIn.
            user.Login(args[0], args[1]);
            wsk.Send(user.IsLoggedIn ? "Logged in as " + args[0] + "." : "Login failed.");
        }

        private void SendUsers()
        {
            // With Guest and Guest1 connected this sends "/users Guest Guest1", with the names in
            // the collection's order.
            SendAll("/users " + string.Join(" ", _users.Values.Cast<User>().Select(u => u.UserName)));
        }

        private void SendAll(string text)
        {
            // A copy, as a failed send may remove its user while this runs.
            foreach (Winsock wsk in _sockets.Values.ToList())
            {
                wsk.Send(text);
            }
        }
    }
}
