using System;
using System.Collections;
using Microsoft.VisualBasic.CompilerServices;

namespace Chatter_Server
{
    public class UserCollection : Hashtable
    {

        public UserCollection() : base() { }


        public void Add(Guid gid)
        {
            User ue = new User(gid);
            ue.UserName = GenerateName();
  
            base.Add(gid, ue);
        }

        private string GenerateName()
        {
            string name = "Guest";
            int x = 1;

            while (x <= Count)
            {
                if (!HasName(name + StringType.FromInteger(x)))
                {
                    return name + StringType.FromInteger(x);
                }
                x++;
            }
            return name;
        }

        public Guid FindUsr(string name, bool case_sensitive = false)
        {
            foreach (User ue in this.Values)
            {
                if (case_sensitive ? StringType.StrCmp(ue.UserName, name, false) == 0 : StringType.StrCmp(ue.UserName.ToLower(), name.ToLower(), false) == 0)
                {
                    return ue.wskGUID;
                }
            }

            return Guid.Empty; // we MUST return a value.
        }

        public bool HasName(string name)
        {
            // If this returns true, then a user with the same name exists
            foreach (User ue in this.Values)
            {
                if (StringType.StrCmp(ue.UserName, name, false) == 0)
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
