/*
 * Event arguments carrying a list of file-info results and the request identity they belong to.
 * The parameterless constructor leaves both null until they are set.
 */
using System;
using System.Collections.Generic;


namespace SteamLayerWrap
{
    public class UGCDetailsArgs : EventArgs
    {
        List<SteamFileInfoWrap> _list;
        RequestIdentityWrap _reqId;

        public UGCDetailsArgs(RequestIdentityWrap reqId, List<SteamFileInfoWrap> list)
        {
            List = list;
            RequestId = reqId;
        }

        public UGCDetailsArgs() { }

        public List<SteamFileInfoWrap> List { get { return _list; } set { _list = value; } }
        public RequestIdentityWrap RequestId { get { return _reqId; } set { _reqId = value; } }
    }
}
