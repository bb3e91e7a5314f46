/*
 * Declares the contracts describing each data type and page, and the phone book format codes. In
 * those codes Invalid is -1 and MaxSupported is an alias of Binary201, the highest value at 4.
 */
using System.Collections.Generic;

namespace ContentManager.Configuration
{
    public interface IDataProxyInfo
    {
        bool IsLoadAllowed { get; }
        bool IsTransferable { get; }
        IList<string> FileExts { get; }
        IList<string> Legacy { get; }
        IList<string> InternalDependency { get; }
        IList<string> ExternalDependency { get; }
    }

    public interface IPageInfo
    {
        bool IsReadOnly { get; }
        bool IsHideIfEmpty { get; }
        string LocalizedName { get; }
        GlobalTypes.eType TypeId { get; }
    }

    public enum PhoneBookFormat
    {
        Invalid = -1,
        Binary100 = 0,
        OldPbkMngr = 1,
        OldGreekPbkMngr = 2,
        Binary200 = 3,
        Binary201 = 4,
        MaxSupported = Binary201
    }
}
