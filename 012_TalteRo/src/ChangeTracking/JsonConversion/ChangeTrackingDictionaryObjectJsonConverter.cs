/*
 * Json.NET converter that stores a dictionary as a JSON object whose property names come from each
 * value's single [JsonDictionaryKey] property. Reading accepts either that object form or an array
 * of values; for an array it builds the dictionary from each item's key property. Writing produces
 * the object form, or null for a null dictionary. TKey must be int or string, and the key property
 * must be int or string; the key property is checked once per closed type when the static lookup
 * runs.
 */
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;

namespace TalteRo.ChangeTracking.JsonConversion
{
    //use dictionaries instead of arrays to speed up object retrieval

    public class ChangeTrackingDictionaryObjectJsonConverter<TKey, TValue> : JsonConverter<Dictionary<TKey, TValue>>
    {
        // Cache the PropertyInfo for the key property (computed once per closed generic type).
        private static readonly PropertyInfo KeyProperty = GetKeyProperty();

        /// <summary>
        /// Finds the public instance property that carries [JsonDictionaryKey]. Because this runs
        /// from a static initializer, any exception here surfaces as a TypeInitializationException
        /// on first use of the closed converter type.
        /// </summary>
        private static PropertyInfo GetKeyProperty()
        {
            var keyProps = typeof(TValue)
                .GetProperties(BindingFlags.Public | BindingFlags.Instance)
                .Where(p => p.GetCustomAttribute<JsonDictionaryKeyAttribute>() != null)
                .ToList();

            if (keyProps.Count == 0)
                throw new InvalidOperationException(
                    $"Type {typeof(TValue).FullName} must have one property marked with [JsonDictionaryKey].");

            if (keyProps.Count > 1)
                throw new InvalidOperationException(
                    $"Type {typeof(TValue).FullName} has multiple properties marked with [JsonDictionaryKey].");

            var kp = keyProps[0];
            var propType = kp.PropertyType;

            // The property type is limited to int and string because WriteJson can only turn those
            // into property names.
            if (propType != typeof(int) && propType != typeof(string))
                throw new InvalidOperationException(
                    $"Property '{kp.Name}' on type {typeof(TValue).FullName} marked with [JsonDictionaryKey] must be int or string.");

            return kp;
        }

        public override Dictionary<TKey, TValue> ReadJson(
            JsonReader reader, Type objectType, Dictionary<TKey, TValue> existingValue, bool hasExistingValue, JsonSerializer serializer)
        {
            // A JSON null gives a null dictionary rather than an empty one.
            if (reader.TokenType == JsonToken.Null)
                return null;

            // Load into JToken to distinguish Object vs Array
            var token = JToken.Load(reader);

            // If it's an object (dictionary) we can delegate to the default dictionary conversion,
            // but if the JSON key types don't match TKey we need to convert keys.
            if (token.Type == JTokenType.Object)
            {
                // Deserialize as two-step: JSON keys are strings in JSON objects.
                if (typeof(TKey) == typeof(string))
                {
                    // JSON keys are strings already - safe to deserialize.
                    return token.ToObject<Dictionary<TKey, TValue>>(serializer);
                }

                // Convert string JSON keys to the target key type before deserializing values.
                if (typeof(TKey) == typeof(int))
                {
                    // First deserialize into Dictionary<string, TValue>
                    var stringDict = token.ToObject<Dictionary<string, TValue>>(serializer);
                    var result = new Dictionary<TKey, TValue>();

                    // Keys come from the JSON property names, not from the values' key property.
                    // If two names parse to the same int, such as "1" and "01", the later one
                    // wins.
                    foreach (var kv in stringDict)
                    {
                        object convertedKey = ConvertStringKey(kv.Key, typeof(TKey));
                        result[(TKey)convertedKey] = kv.Value;
                    }

                    return result;
                }

                // Reached for object input when TKey is neither string nor int.
                throw new JsonSerializationException($"Unsupported dictionary key type {typeof(TKey).FullName}. Only int and string are supported.");
            }

            // Legacy array case
            if (token.Type == JTokenType.Array)
            {
                // In the array form, each item's key is read from its [JsonDictionaryKey]
                // property.
                var list = token.ToObject<List<TValue>>(serializer);
                var dict = new Dictionary<TKey, TValue>();

                foreach (var item in list)
                {
                    // Null items are dropped without error.
                    if (item == null) continue;

                    object keyObj = KeyProperty.GetValue(item);
                    if (keyObj == null)
                        throw new JsonSerializationException($"Key property '{KeyProperty.Name}' on type {typeof(TValue).Name} is null.");

                    // Convert key to the dictionary TKey.
                    // Handle common numeric -> string or string -> int conversions.
                    object convertedKey = ConvertKeyValue(keyObj, typeof(TKey));

                    // Unlike the object path, a repeated key here throws instead of overwriting.
                    if (dict.ContainsKey((TKey)convertedKey))
                        throw new JsonSerializationException($"Duplicate key '{convertedKey}' found while converting legacy array to Dictionary<{typeof(TKey).Name}, {typeof(TValue).Name}>.");

                    dict[(TKey)convertedKey] = item;
                }

                return dict;
            }

            // Any token other than an object, an array or null, such as a bare number, is
            // rejected.
            throw new JsonSerializationException($"Unexpected token {token.Type} when parsing Dictionary<{typeof(TKey).Name}, {typeof(TValue).Name}>.");
        }

        public override void WriteJson(JsonWriter writer, Dictionary<TKey, TValue> value, JsonSerializer serializer)
        {
            if (value == null)
            {
                writer.WriteNull();
                return;
            }

            writer.WriteStartObject();

            // The written property name comes from each value's key property, not from the
            // dictionary key. An entry stored under 5 whose value has key 7 is therefore written
            // as "7".
            foreach (var kv in value)
            {
                var item = kv.Value;

                // A null value is written as null under an empty property name.
                if (item == null)
                {
                    writer.WritePropertyName(string.Empty);
                    writer.WriteNull();
                    continue;
                }

                object keyObj = KeyProperty.GetValue(item);
                if (keyObj == null)
                    throw new JsonSerializationException($"Key property '{KeyProperty.Name}' on type {typeof(TValue).Name} is null.");

                // Convert key to string for JSON writer.
                string propName;
                if (keyObj is string s)
                    propName = s;
                else if (keyObj is int i)
                    propName = i.ToString();
                else
                    throw new JsonSerializationException($"Property '{KeyProperty.Name}' on type {typeof(TValue).Name} marked with [JsonDictionaryKey] must be int or string.");

                writer.WritePropertyName(propName);
                // The whole value follows its name and is serialized with the same serializer.
                serializer.Serialize(writer, item);
            }

            writer.WriteEndObject();
        }

        /// <summary>
        /// Used for the array form. A string target takes the key's text, and an int target accepts
        /// an int or a parsable string, so "42" gives 42 and "abc" throws.
        /// </summary>
        private static object ConvertKeyValue(object rawKey, Type targetKeyType)
        {
            // Handle int <-> string conversions
            if (targetKeyType == typeof(string))
            {
                return rawKey.ToString();
            }
            else if (targetKeyType == typeof(int))
            {
                if (rawKey is int) return (int)rawKey;
                if (rawKey is string s && int.TryParse(s, out var n)) return n;
                throw new JsonSerializationException($"Cannot convert key value '{rawKey}' to int.");
            }

            throw new JsonSerializationException($"Unsupported dictionary key type {targetKeyType.FullName}. Only int and string are supported.");
        }

        /// <summary>
        /// Used for object-form property names, which are always strings; int targets need a
        /// parsable name.
        /// </summary>
        private static object ConvertStringKey(string key, Type targetKeyType)
        {
            if (targetKeyType == typeof(string))
                return key;

            if (targetKeyType == typeof(int))
            {
                if (int.TryParse(key, out var n))
                    return n;
                throw new JsonSerializationException($"Cannot convert JSON object key '{key}' to int.");
            }

            throw new JsonSerializationException($"Unsupported dictionary key type {targetKeyType.FullName}. Only int and string are supported.");
        }
    }
}
