// Stand-in for the System.Net.Json library, written from the program's calls only (JsonObject.Name,
// JsonObject.GetValue, the type JsonArrayCollection). JsonTextParser hands the reading on to Newtonsoft.Json
// and turns its tokens into this tree.
using System.Collections.Generic;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;

namespace System.Net.Json
{
    /// <summary>A named JSON value: the member name inside its object, "" elsewhere.</summary>
    public abstract class JsonObject
    {
        public string Name { get; set; } = string.Empty;

        /// <summary>The value: a string, number, Boolean or Nothing, or the list of children of a
        /// collection.</summary>
        public abstract object GetValue();
    }

    /// <summary>A JSON object: its members in the order they were written.</summary>
    public class JsonObjectCollection : JsonObject
    {
        internal readonly List<JsonObject> Items = new List<JsonObject>();

        public override object GetValue()
        {
            return Items;
        }
    }

    /// <summary>A JSON array.</summary>
    public class JsonArrayCollection : JsonObjectCollection
    {
    }

    /// <summary>A string, number, Boolean or null.</summary>
    public class JsonValue : JsonObject
    {
        private readonly object _value;

        public JsonValue(object value)
        {
            _value = value;
        }

        public override object GetValue()
        {
            return _value;
        }
    }

    public class JsonTextParser
    {
        /// <summary>Reads JSON text into a tree of JsonObject.</summary>
        public JsonObject Parse(string text)
        {
            // Dates stay strings, as they are written.
            var reader = new JsonTextReader(new IO.StringReader(text)) { DateParseHandling = DateParseHandling.None };
            return Convert(JToken.ReadFrom(reader), string.Empty);
        }

        private static JsonObject Convert(JToken token, string name)
        {
            JsonObject result;
            if (token is JObject obj)
            {
                var collection = new JsonObjectCollection();
                foreach (JProperty member in obj.Properties())
                    collection.Items.Add(Convert(member.Value, member.Name));
                result = collection;
            }
            else if (token is JArray array)
            {
                var collection = new JsonArrayCollection();
                foreach (JToken element in array)
                    collection.Items.Add(Convert(element, string.Empty));
                result = collection;
            }
            else
            {
                result = new JsonValue(((JValue)token).Value);
            }
            result.Name = name;
            return result;
        }
    }
}
