/*
 * Keeps an in-memory list of user state records, holding at most one record per user ID as long as
 * entries are added through Que_ADD. Que_ADD looks for a record with the same ID and refreshes it,
 * or appends a new one; Que_CLEAN empties the list.
 */
using System;
using System.Collections.Generic;

namespace CalsaRia
{
    #region "Queu Processor"
    /// <summary>
    /// One user's name, ID, on/off state, a path derived from the ID, and the time of the last
    /// change.
    /// </summary>
    public class UserStateObject
    {
        private Boolean _State;
        private String _UserName;
        private String _UserID;
        private String _Path;
        private DateTime _ActionTime;

        public String USER_Name
        {
            get { return _UserName; }
            set { _UserName = value; }
        }
        public String USER_Id
        {
            get { return _UserID; }
            set { _UserID = value; }
        }
        public String USER_Path
        {
            get { return _Path; }
            set { _Path = value; }
        }


        public Boolean USER_State
        {
            get { return _State; }
            set { _State = value; }
        }
        public DateTime USER_ActionTime
        {
            get { return _ActionTime; }
            set { _ActionTime = value; }
        }

        public UserStateObject(String mUserName, String mUserID,Boolean mState)
        {
            this._State = mState;
            this._UserName = mUserName;
            this._UserID = mUserID;
            // The path is built once from the ID, so ID "42" gives PATHX\42; changing USER_Id
            // later leaves the path as it was.
            this._Path = "PATHX\\" + mUserID;
            this._ActionTime = DateTime.Now;
        }
    }

    public class UserStateQues
    {
        /// <summary>
        /// Created by the constructor; Que_List can replace it, and Que_ADD and Que_CLEAN then work
        /// on the replacement directly.
        /// </summary>
        List<UserStateObject> _WorkingObject;

        public List<UserStateObject> Que_List
        {
            get { return _WorkingObject; }
            set { _WorkingObject = value; }
        }
        void Init_This()
        {
            if (this._WorkingObject == null)
            {
                this._WorkingObject = new List<UserStateObject>();
            }
        }
        public UserStateQues()
        {
            Init_This();
        }
        /// <summary>
        /// IDs are compared with string ==, which is case-sensitive, so "Ab" and "ab" become
        /// separate records. A match resets ActionTime to now but keeps the original USER_Path.
        /// </summary>
        public void Que_ADD(String vUserName, String vUserID, Boolean vState)
        {
            Boolean UEX = false;
            for (int A=0;A<=_WorkingObject.Count-1;A++)
            {
                if (_WorkingObject[A].USER_Id == vUserID)
                {
                    _WorkingObject[A].USER_Id = vUserID;
                    _WorkingObject[A].USER_Name = vUserName;
                    _WorkingObject[A].USER_State = vState;
                    _WorkingObject[A].USER_ActionTime = DateTime.Now;
                    UEX = true;
                    break;
                }
            }
            if (!UEX)
            {
                _WorkingObject.Add(new UserStateObject(vUserName, vUserID,vState));
            }
        }
        public void Que_CLEAN()
        {
            this._WorkingObject.Clear();
        }
    }

    #endregion
}
