/*
 * Reads rows from a SQLite file opened read-only and turns each row into a new object of a
 * caller-chosen type. Every non-null column is copied into the writable property whose name
 * matches the column, ignoring case. GetSeriesInfo reads the whole SeriesInfo table through
 * Select. Select returns null when SQLite raises an error, for example a missing file or table. It
 * returns an empty list when no rows match, and conversion errors from Convert are not caught.
 */
namespace SampleProject.Drivers
{
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using Microsoft.Data.Sqlite;
    using SampleProject.Model.Entity.Device;

    /// <summary>
    /// 機種定義データベース（SQLite）を読むクラス。列の名前と同じ名前のプロパティに値を入れる。
    /// </summary>
    public class SQLiteWrapper
    {
        /// <summary>
        /// シリーズ情報を取得する（開けなければ null）
        /// </summary>
        public List<SeriesInfoEntity> GetSeriesInfo(string dbPath)
        {
            // A null where clause selects every row.
            return this.Select<SeriesInfoEntity>(dbPath, "SeriesInfo", null);
        }

        /// <summary>
        /// 表の行を読む。where は @p0, @p1… で値を受ける条件。開けない・表が無いときは null
        /// </summary>
        public List<T> Select<T>(string dbPath, string table, string where, params object[] args)
        {
            // ReadOnly mode means the database file is never created or modified by this class.
            var builder = new SqliteConnectionStringBuilder { DataSource = dbPath, Mode = SqliteOpenMode.ReadOnly };
            try
            {
                using (var connection = new SqliteConnection(builder.ToString()))
                {
                    connection.Open();
                    using (var command = connection.CreateCommand())
                    {
                        // The table name is quoted with any inner double quotes doubled, so it is
                        // read as one identifier. The where text is appended unchanged, and values
                        // must come through the @p parameters.
                        command.CommandText = $"SELECT * FROM \"{table.Replace("\"", "\"\"")}\"" + (string.IsNullOrEmpty(where) ? string.Empty : " WHERE " + where);
                        // args may be null, in which case nothing is bound. Index i binds @p{i},
                        // so args { "E1" } binds @p0 = "E1".
                        for (int i = 0; i < (args?.Length ?? 0); i++)
                        {
                            // A null argument is bound as DBNull.Value.
                            command.Parameters.AddWithValue("@p" + i, args[i] ?? DBNull.Value);
                        }

                        using (var reader = command.ExecuteReader())
                        {
                            // The lookup is built once per query and matches column names to
                            // settable properties ignoring case. Two writable properties whose
                            // names differ only by case make ToDictionary throw.
                            var properties = typeof(T).GetProperties().Where(p => p.CanWrite).ToDictionary(p => p.Name, StringComparer.OrdinalIgnoreCase);
                            var result = new List<T>();
                            while (reader.Read())
                            {
                                // Types without a public parameterless constructor are created
                                // with no constructor call, so their field and property
                                // initializers do not run.
                                var row = (T)(typeof(T).GetConstructor(Type.EmptyTypes) != null ? Activator.CreateInstance(typeof(T)) : System.Runtime.Serialization.FormatterServices.GetUninitializedObject(typeof(T)));
                                for (int i = 0; i < reader.FieldCount; i++)
                                {
                                    // Null columns and columns without a matching property are
                                    // skipped, and the property keeps its initial value.
                                    if (!reader.IsDBNull(i) && properties.TryGetValue(reader.GetName(i), out var property))
                                    {
                                        // Nullable properties convert to their underlying type.
                                        var type = Nullable.GetUnderlyingType(property.PropertyType) ?? property.PropertyType;
                                        var value = reader.GetValue(i);
                                        // Enum targets go through Int64, so an integer column
                                        // holding 2 becomes the member with value 2. Other types
                                        // use Convert.ChangeType, which throws when the value
                                        // cannot be converted.
                                        property.SetValue(row, type.IsEnum ? Enum.ToObject(type, Convert.ToInt64(value)) : Convert.ChangeType(value, type));
                                    }
                                }

                                result.Add(row);
                            }

                            return result;
                        }
                    }
                }
            }
            catch (SqliteException)
            {
                // Only SQLite errors become null; every other exception reaches the caller.
                return null;
            }
        }
    }
}
