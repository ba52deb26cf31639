/*
 * Tracks chat users in a hashtable keyed by each connection's GUID and gives each new entry a
 * guest name not already in use. Add builds a User, asks GenerateName for a name that HasName
 * reports free, then stores it. FindUsr maps a name back to its GUID.
 */
using System;
using System.Collections;

namespace Chatter_Server
{
    public class UserCollection : Hashtable
    {

        public UserCollection() : base() { }


        /// <summary>
        /// Adding a GUID that is already present makes Hashtable.Add throw ArgumentException.
        /// </summary>
        public void Add(Guid gid)
        {
            User ue = new User(gid);
            ue.UserName = GenerateName();
  
            base.Add(gid, ue);
        }

        /// <summary>
        /// Tries Guest1 up to GuestN, where N is the count before the new user is stored. With 0
        /// users the loop is skipped and plain "Guest" is returned; with one user named "Guest",
        /// Guest1 is chosen.
        /// </summary>
        private string GenerateName()
        {
            string name = "Guest";
            int x = 1;

            while (x <= Count)
            {
                if (!HasName(name + x))
                {
                    return name + x;
                }
                x++;
            }
            return name;
        }

        /// <summary>
        /// Hashtable order is unspecified, so if several names match, which GUID is returned is not
        /// fixed. Guid.Empty means no match.
        /// </summary>
        public Guid FindUsr(string name, bool case_sensitive = false)
        {
            foreach (User ue in this.Values)
            {
                if (case_sensitive ? ue.UserName == name : ue.UserName.ToLower() == name.ToLower())
                {
                    return ue.wskGUID;
                }
            }

            return Guid.Empty; // we MUST return a value.
        }

        /// <summary>
        /// Unlike FindUsr's default, this comparison is case-sensitive.
        /// </summary>
        public bool HasName(string name)
        {
            // If this returns true, then a user with the same name exists
            foreach (User ue in this.Values)
            {
                if (ue.UserName == name)
                {
                    return true;
                }
            }

            return false;
        }


    }

    public class User
    {
        private string _name;
        private Guid _wsk; // the winsock 
        private bool _loggedIn;

        public string UserName
        {
            get
            {
                return _name;
            }
            set
            {
                _name = value;
            }
        }

        public Guid wskGUID
        {
            get
            {
                return _wsk;
            }
        }

        public bool IsLoggedIn
        {
            get
            {
                return _loggedIn;
            }
        }

        /// <summary>
        /// A new user starts logged out and has no name until UserCollection.Add sets one.
        /// </summary>
        public User(Guid wsk)
        {
            _wsk = wsk;
            _loggedIn = false;
        }
        public void Login(string user, string password)
        {
            _loggedIn = true;
        }

    }
}
