/*
 * Value type holding the total and free remote storage quota; both default to zero.
 */
namespace Publisher
{
    public struct StorageQuotaInfo
    {
        public ulong Total { get; set; }
        public ulong Free { get; set; }
    }
}
