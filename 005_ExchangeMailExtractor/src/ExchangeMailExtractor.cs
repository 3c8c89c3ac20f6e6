using Microsoft.Exchange.WebServices.Data;
using System.Collections.Generic;

namespace ExchangeMailExtractor
{
    public partial class RequestManager
    {
        /// <summary>
        /// OnCollect receives each ExchangeObject a collecting request produces.
        /// </summary>
        public interface ICollectRequest : IRequest
        {
            void OnCollect(ExchangeObject exchangeObject);
        }

        public interface IItemCollectRequest : ICollectRequest, IRequest
        {
            Folder RootFolder { get; }
        }
    }
    public class ExchangeObject
    {
        object _item;
        ExchangeObjectType _itemType = ExchangeObjectType.MailItems;
        ExtendedProperties _itemProperties = null;

        string _path = string.Empty;
        int _itemsCount = 0;
        int _foldersCount = 0;

        Dictionary<object, ExtendedProperties> _itemCollection = new Dictionary<object, ExtendedProperties>();

        /// <summary>
        /// Folder form: ItemProperties stays null and ItemCollection stays an empty dictionary.
        /// </summary>
        public ExchangeObject(object item, ExchangeObjectType itemType, string path, int itemsCount, int foldersCount)
        {
            _item = item;
            _itemType = itemType;

            _path = path;
            _itemsCount = itemsCount;
            _foldersCount = foldersCount;
        }

        /// <summary>
        /// Single-item form: Path stays empty and both counts stay zero.
        /// </summary>
        public ExchangeObject(object item, ExchangeObjectType itemType, ExtendedProperties itemProperties)
        {
            _item = item;
            _itemType = itemType;
            _itemProperties = itemProperties;
        }

        /// <summary>
        /// Batch form: Item and ItemProperties stay null, Path stays empty, and both counts stay
        /// zero.
        /// </summary>
        public ExchangeObject(Dictionary<object, ExtendedProperties> itemCollection, ExchangeObjectType itemType)
        {
            // The dictionary passed in is stored as is, not copied, so later changes by the caller
            // show through ItemCollection. A null argument replaces the empty default, and
            // ItemCollection then returns null.
            _itemCollection = itemCollection;
            _itemType = itemType;
        }

        public object Item
        {
            get { return _item; }
        }

        public ExchangeObjectType ItemType
        {
            get { return _itemType; }
        }

        public ExtendedProperties ItemProperties
        {
            get { return _itemProperties; }
        }

        public string Path
        {
            get { return _path; }
        }

        public int ItemsCount
        {
            get { return _itemsCount; }
        }

        public int FoldersCount
        {
            get { return _foldersCount; }
        }

        public Dictionary<object, ExtendedProperties> ItemCollection
        {
            get { return _itemCollection; }
        }
    }
}
