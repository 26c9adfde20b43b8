/*
 * Base for Json.NET converters that choose a concrete subtype of T by looking at the raw JSON
 * object before filling it in. ReadJson loads the whole object into a JObject, asks the subclass's
 * Create for an empty instance, and then has the serializer populate that instance from the same
 * JObject. Writing is not supported.
 */
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using System;

namespace Pelvera.DocKIT.Core.Azure
{
    public abstract class JsonCreationConverter<T> : JsonConverter
    {
        protected abstract T Create(Type objectType, JObject jObject);

        public override bool CanConvert(Type objectType)
        {
            // Applies to T itself and to every type assignable to T.
            return typeof(T).IsAssignableFrom(objectType);
        }

        public override object ReadJson(JsonReader reader, Type objectType, object existingValue, JsonSerializer serializer)
        {

            JObject jObject = JObject.Load(reader);

            T target = Create(objectType, jObject);
            // A fresh reader over the JObject is needed because the original reader has already
            // been consumed by Load.
            serializer.Populate(jObject.CreateReader(), target);
            return target;
        }

        public override void WriteJson(JsonWriter writer, object value, JsonSerializer serializer)
        {
            // The converter works only for reading; serializing a matching type through it throws.
            throw new NotSupportedException();
        }
    }
}
