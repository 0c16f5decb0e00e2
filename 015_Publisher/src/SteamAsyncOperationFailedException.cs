/*
 * Exception carrying the three error values of a failed asynchronous Steam operation; the facade
 * uses it to fault awaited create and update tasks.
 */
namespace Publisher
{
    using System;

    public class SteamAsyncOperationFailedException : Exception
    {
        public int ErrorCode { get; private set; }

        public string ErrorMessage { get; private set; }

        public int SteamErrorCode { get; private set; }


        public SteamAsyncOperationFailedException(int errorCode, string errorMessage, int steamErrorCode) :
            base(string.Format("Steam error code: {2}, Error code: {0}, Error message: {1}", errorCode, errorMessage, steamErrorCode))
        {
            ErrorCode = errorCode;
            ErrorMessage = errorMessage;
            SteamErrorCode = steamErrorCode;
        }
    }
}
